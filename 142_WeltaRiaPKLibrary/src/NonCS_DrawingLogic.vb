' Routes drawing requests for windows, grille bars and mulls to one of several drawing paths:
' stile-and-rail products, windows whose ADP object is synced to UEF level, out-of-sync ADP
' objects, and flat drawings handled by OldDrawingLogic. There are three families of entry points.
' The plain one draws section 0, the indexed one takes an integer section number, and the
' sectioned one takes a DrawingSection, and all three share the same dispatch. Section 100 never
' draws the item itself, numbers of 10000 and above are for detail drawings, and other numbers
' draw normally. Parametric sections take separate routes: windows go to visualization or
' dimension drawing, grille bars get a textured 3D mesh, and mulls get a parameter list built for
' DrawMull3D. The After hooks only log, and the offset cache is released when the script is
' disposed.
Imports System.Math
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports System.Windows.Media
Imports System.Windows
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Maps string keys to offset lists and is disposed together with the script in DisposeScript.
    ''' </summary>
    Private m_OffsetCache As New ZALDETIACacheGeneric(Of String, DrawingOffsetList)
    ''' <summary>
    ''' Starts as Nothing, so any reader of this map must allow for it not being built.
    ''' </summary>
    Private m_sashDrawingParameters As Dictionary(Of String, Single) = Nothing

    ''' <summary>
    ''' Base disposal runs first, then the offset cache is disposed.
    ''' </summary>
    Protected Overrides Sub DisposeScript()
        MyBase.DisposeScript()
        m_OffsetCache.Dispose()
    End Sub

#Region " Drawing Interface code "


    ''' <summary>
    ''' Fills one DrawingInformation in order: shape from the window type, product type, then
    ''' GetUnitWide, then GetDrawingInformation, each adding to the same object.
    ''' </summary>
    Public Function GetDrawingDetails(ByVal window As AWindow) As DrawingInformation
        Dim info As New DrawingInformation
        info.Shape = window.WindowType
        info.ProductType = Me.GetDrawingProductType(window)
        Me.GetUnitWide(window, info)
        Me.GetDrawingInformation(window, info)
        Return info
    End Function


    'NOTE: No AWindowset Inteface provided for stile and rail drawing
    Public Overridable Sub BeforeWindowDrawMe(ByVal window As AWindow)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe>")

        ' These five stile-and-rail product types bypass ADP sync checks; the sectioned variant
        ' tests this with IsStileAndRail rather than this inline list.
        If (window.ProductType = ProductTypes.Entry_StileAndRail_LeftSidelight) OrElse _
               (window.ProductType = ProductTypes.Entry_StileAndRail_Lite) OrElse _
               (window.ProductType = ProductTypes.Entry_StileAndRail_RightSidelight) OrElse _
               (window.ProductType = ProductTypes.Entry_StileAndRail_Single) OrElse _
               (window.ProductType = ProductTypes.Entry_StileAndRail_TopRail) Then
            Me.StileRailBeforeWindowDrawMe(window)
        Else
            ' Four outcomes: ADP and UEF synced go to DrawUEFWindow; ADP-synced only goes to
            ' OldDrawingLogic; an unsynced but present ADP gets a UEF drawing plus UEF glass; no
            ' ADP goes to OldDrawingLogic.
            If IsWindowADPSynced(window, ADPSyncLevels.ADPSync) Then
                If IsWindowADPSynced(window, ADPSyncLevels.UEFSync) Then
                    Me.DrawUEFWindow(window)
                Else
                    ' Section 0 is the default, unindexed drawing, the same number the plain
                    ' grille and mull entry points pass on.
                    Me.OldDrawingLogic(window, 0)
                End If

            ElseIf window.ADP IsNot Nothing Then
                'ADP object is out of sync, draw it as UEF
                Me.DrawUEFWindow(window)

                'Build UEFGlass if possible.
                Me.GenerateUEFGlass(window)
            Else
                'ADP object appears to be a flat drawing, send to OldDrawingLogic
                Me.OldDrawingLogic(window, 0)
            End If
        End If

        ' Runs after every branch, stile-and-rail included.
        Me.DrawAssignedImage(window)

        ' Garage doors get their image set after the assigned image has been drawn.
        If window.ProductType = ProductTypes.Entry_GarageDoor Then
            Me.SetGarageDoorImage(window)
        End If
    End Sub

    Protected Sub StileRailBeforeWindowDrawMe(ByVal window As AWindow)
        ' When ValidForDrawing fails nothing is drawn here, although the callers still run
        ' DrawAssignedImage afterwards.
        If ValidForDrawing(window) Then
            Me.DrawUEFWindow(window)
            Me.GenerateUEFGlass(window)
        End If
    End Sub

    ''' <summary>
    ''' Only logs; nothing is drawn after the window.
    ''' </summary>
    Public Overridable Sub AfterWindowDrawMe(ByVal window As AWindow)

        StatusLogging.WriteSimpleLogMessage("<AfterWindowDrawMe>")

    End Sub

    Public Overridable Sub BeforeIndexedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer)
        StatusLogging.WriteSimpleLogMessage("<BeforeIndexedWindowDrawMe>")
        ' Section 100 draws nothing but still reaches DrawAssignedImage. Every other number below
        ' 10000, negatives included, is drawn. Numbers of 10000 and above skip drawing and only
        ' get the assigned image.
        Select Case DrawSection
            Case 100
                ' Skip drawing the original drawing.
            Case Is < 10000

                ' A custom property named for this section takes the place of normal drawing, for
                ' example "ParametricObject3" for section 3. The assigned image below is still
                ' drawn.
                If Not IsNothing(GetCustomWindowProperty(SourceWindow, "ParametricObject" & DrawSection)) Then Exit Select

                If (SourceWindow.ProductType = ProductTypes.Entry_StileAndRail_LeftSidelight) OrElse _
               (SourceWindow.ProductType = ProductTypes.Entry_StileAndRail_Lite) OrElse _
               (SourceWindow.ProductType = ProductTypes.Entry_StileAndRail_RightSidelight) OrElse _
               (SourceWindow.ProductType = ProductTypes.Entry_StileAndRail_Single) OrElse _
               (SourceWindow.ProductType = ProductTypes.Entry_StileAndRail_TopRail) Then
                    Me.StileRailBeforeWindowDrawMe(SourceWindow)
                Else
                    If IsWindowADPSynced(SourceWindow, ADPSyncLevels.ADPSync) Then
                        If IsWindowADPSynced(SourceWindow, ADPSyncLevels.UEFSync) Then
                            Me.DrawUEFWindow(SourceWindow)
                        Else
                            ' Unlike the unindexed path, the section number is passed through to
                            ' OldDrawingLogic.
                            Me.OldDrawingLogic(SourceWindow, DrawSection)
                        End If

                    ElseIf SourceWindow.ADP IsNot Nothing Then
                        'ADP object is out of sync, draw it as UEF
                        Me.DrawUEFWindow(SourceWindow)

                        'Build UEFGlass if possible.
                        Me.GenerateUEFGlass(SourceWindow)
                    Else
                        'ADP object appears to be a flat drawing, send to OldDrawingLogic
                        Me.OldDrawingLogic(SourceWindow, DrawSection)
                    End If
                End If
        End Select

        ' Runs for every section number, unlike the sectioned variant, which checks the section's
        ' model and image first.
        Me.DrawAssignedImage(SourceWindow)

    End Sub

    Public Overridable Sub AfterIndexedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer)
        StatusLogging.WriteSimpleLogMessage("<AfterIndexedWindowDrawMe>")

    End Sub

    Public Overridable Sub BeforeSectionedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection)
        StatusLogging.WriteSimpleLogMessage("<BeforeSectionedWindowDrawMe>")

        ' The order matters: a 3D parametric section is handled first, then dimension detail
        ' sections, then the number-based cases. Neither of the first two branches reaches
        ' DrawAssignedImage.
        If DrawSection.Is3D And DrawSection.RunParametric Then
            'Run parametric for 3D visualizations
            Me.DrawVisualization(SourceWindow, DrawSection)
        ElseIf Me.DrawMeNumberIsDimensionDetail(DrawSection) Then
            ' Run parametric for 2D dimension drawing
            Me.DrawDimensionDetail(SourceWindow, DrawSection)
        Else
            Select Case DrawSection.DrawMeNumber
                Case 100
                    ' This is where a control (representing a Configurator graphic) will draw in the RenderControl to the Drawing Canvas.
                Case Is >= 10000
                    ' This is where a scripter defines detail drawings and returns their image data.
                    SourceWindow.GetPC(DrawSection).ClearPrimes()
                    ''If the DE isn't called via ExportAs and if the scripted DE doesn't clear the window's
                    ''internal PrimeContainer, then when the DE returns CS (see DeltaEditorExtensions)
                    ''will grab the internal PrimeContainer and place it onto the Document's PrimeContainer.
                    ''The PrimeContainer is then packaged into a simple model which is returned to the
                    ''client for pickup by the Win32 application. When this win32 application has a chance
                    ''it will display the DD bits on canvas of the AutoCAD drawing.
                    DrawDetailDrawing(SourceWindow, DrawSection)

                Case Else
                    ' Same override check as the indexed path, keyed by the section's DrawMe
                    ' number.
                    If Not IsNothing(GetCustomWindowProperty(SourceWindow, "ParametricObject" & DrawSection.DrawMeNumber)) Then Exit Select
                    If IsStileAndRail(SourceWindow.ProductType) Then
                        Me.StileRailBeforeWindowDrawMe(SourceWindow)

                    Else
                        If IsWindowADPSynced(SourceWindow, ADPSyncLevels.ADPSync) Then
                            If IsWindowADPSynced(SourceWindow, ADPSyncLevels.UEFSync) Then
                                Me.DrawUEFWindow(SourceWindow)
                            Else
                                ' The DrawMe number stands in for the integer section used by the
                                ' indexed path.
                                Me.OldDrawingLogic(SourceWindow, DrawSection.DrawMeNumber)
                            End If

                        ElseIf SourceWindow.ADP IsNot Nothing Then
                            'ADP object is out of sync, draw it as UEF
                            Me.DrawUEFWindow(SourceWindow)

                            'Build UEFGlass if possible.
                            Me.GenerateUEFGlass(SourceWindow)
                        Else
                            'ADP object appears to be a flat drawing, send to OldDrawingLogic
                            Me.OldDrawingLogic(SourceWindow, DrawSection.DrawMeNumber)
                        End If
                    End If
            End Select

            ' The assigned image is drawn only when the section carries neither an TELDATOR model nor
            ' an image.
            If DrawSection.TELDATORModel Is Nothing And DrawSection.Image Is Nothing Then
                Me.DrawAssignedImage(SourceWindow)
            End If
        End If
    End Sub

    Public Overridable Sub AfterSectionedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection)
        StatusLogging.WriteSimpleLogMessage("<AfterSectionedWindowDrawMe>")

    End Sub


    ''' <summary>
    ''' Delegates with section 0, so the bar is drawn and then gets the window's grille image.
    ''' </summary>
    Public Overridable Sub DrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern)
        Me.IndexedDrawGrilleBar(bar, app, pat, 0)
    End Sub

    Public Overridable Sub IndexedDrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern, ByVal DrawSection As Integer)
        ' For grille bars, sections 100 and 101 and numbers of 10000 and above all draw nothing.
        Select Case DrawSection
            Case 100
            Case 101
            Case Is >= 10000
            Case Else
                bar.DrawMe(app)
                ' Runs after DrawMe so the image is applied to the regions in the bar's prime
                ' container as they stand after drawing.
                Me.AddImageToGrilleBar(bar, app, pat)
        End Select
    End Sub

    Public Overridable Sub SectionedDrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern, ByVal DrawSection As DrawingSection)
        ' A parametric section draws nothing here; only non-parametric sections reach the
        ' number-based cases.
        If Not DrawSection.RunParametric Then

            Select Case DrawSection.DrawMeNumber
                Case 100
                Case 101
                Case Is >= 10000
                Case Else
                    bar.DrawMe(app)
                    Me.AddImageToGrilleBar(bar, app, pat)
            End Select

        End If
    End Sub


    Public Overridable Sub DrawGrilleBar3D(ByVal grilleBar As GrilleBar, _
                                           ByVal drawingSection As DrawingSection, _
                                           ByVal parameters As ParametricItemList, _
                                           ByVal depthOffset As Single)

        'Caution: Some of the following code came from WoodDrawingLogic-DrawIG.vb

        If grilleBar.Positions IsNot Nothing AndAlso grilleBar.Positions.Count > 3 Then
            ' Needs at least four positions, a texture name, and a positive texture width and
            ' height; otherwise the bar's prime container is left as it is, not even cleared. The
            ' positive sizes keep the texture-coordinate division below from dividing by zero.
            If parameters("Grille Texture") IsNot Nothing AndAlso parameters("Grille Texture Width") IsNot Nothing AndAlso parameters("Grille Texture Width").f > 0 AndAlso parameters("Grille Texture Height") IsNot Nothing AndAlso parameters("Grille Texture Height").f > 0 Then

                'Create a new, empty parent PrimeContainer...
                Dim prim As PrimeContainer = grilleBar.GetPC(drawingSection)
                ' Clearing first makes a repeated call replace the Grille layer rather than stack
                ' a second one.
                prim.ClearPrimes()

                'Add an empty top-level layer container...
                Dim layer As New LayerContainer("Grille")

                'Get the width and height of the image for this texture...
                Dim textureWidth As Single = parameters("Grille Texture Width").f
                Dim textureHeight As Single = parameters("Grille Texture Height").f

                'Determine if this mesh needs to be flipped for the interior view...
                Dim mirrorX As Boolean = (parameters("Interior View") IsNot Nothing AndAlso parameters("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase))

                'Create a Mesh...
                Dim mesh As New Draw3DMesh

                'Fill the Mesh with Vertex Information...
                mesh.Positions = New List(Of Media3D.Point3D)(grilleBar.Positions.Count)
                If mirrorX Then
                    For Each point In grilleBar.Positions
                        ' X is negated to mirror the mesh, and every vertex sits on the plane z =
                        ' -depthOffset; for example, a depthOffset of 2 gives z = -2.
                        mesh.Positions.Add(New Media3D.Point3D(-point.X, point.Y, -depthOffset))
                    Next

                    ''need to convert to proper winding order for each triangle
                    mesh.TriangleIndices = New List(Of Integer)(grilleBar.TriangleIndices.Count)
                    ' Mirroring flips triangle orientation, so each triangle (a, b, c) is written
                    ' as (a, c, b). With i starting at 2 and stepping by 3, each pass covers
                    ' indices i-2 to i. For six indices, i is 2 and then 5, and any leftover
                    ' indices that do not make a full triangle are dropped.
                    For i = 2 To grilleBar.TriangleIndices.Count - 1 Step 3
                        mesh.TriangleIndices.Add(grilleBar.TriangleIndices(i - 2))
                        mesh.TriangleIndices.Add(grilleBar.TriangleIndices(i))
                        mesh.TriangleIndices.Add(grilleBar.TriangleIndices(i - 1))
                    Next
                Else
                    For Each point In grilleBar.Positions
                        mesh.Positions.Add(New Media3D.Point3D(point.X, point.Y, -depthOffset))
                    Next
                    ' Without mirroring the indices are copied in their original winding.
                    mesh.TriangleIndices = New List(Of Integer)(grilleBar.TriangleIndices)
                End If

                ' Every normal points along +Z, whether or not the mesh is mirrored.
                mesh.Normals = New List(Of Media3D.Vector3D)(grilleBar.Positions.Count)
                For i = 0 To grilleBar.Positions.Count - 1
                    mesh.Normals.Add(New Media3D.Vector3D(0, 0, 1))
                Next

                'Get and add the Image Filename and relative path to the Prime...
                mesh.BrushImageFilename = parameters("Grille Texture").sB
                mesh.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath

                'Fill the Mesh with TextureCoordinate Information...
                mesh.TextureCoordinates = New List(Of System.Windows.Point)(grilleBar.RelativeTextureCoordinates.Count)
                For Each relCoord In grilleBar.RelativeTextureCoordinates
                    ' Normalises pixel-style coordinates by the texture size; for example, (50,
                    ' 25) on a 100 by 50 texture becomes (0.5, 0.5).
                    mesh.TextureCoordinates.Add(New System.Windows.Point(relCoord.X / textureWidth, relCoord.Y / textureHeight))
                Next

                'Add this Mesh to the layer...
                layer.AddPrime(mesh)

                'Add this image layer to the Part's PrimeContainer...
                prim.AddLayer(layer)

            End If

        End If

    End Sub


    Public Overridable Sub AddImageToGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern)
        ' Takes the image filename from the window's first Grille layer. If several image items
        ' exist there, the last one found wins.
        Dim strImage As String = ""
        If Not app Is Nothing Then
            If Not app.window Is Nothing Then
                If Not app.window.oPC Is Nothing Then
                    For Each lyr As LayerContainer In app.window.oPC.oLayers
                        If lyr.sLayerName = "Grille" Then
                            For Each region As DrawRegion In lyr.oPrimes
                                For Each ret As DrawRegion.RegionItem In region.RegionItems
                                    If ret.Type = DrawRegion.RegionType.Image Then
                                        Dim Image As DrawRegion.RegionImage = DirectCast(ret.Item, DrawRegion.RegionImage)
                                        strImage = Image.Filename
                                    End If
                                Next
                            Next
                            ' Only the first layer named Grille is searched.
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' An empty name means no image was found, and the bar is left unchanged.
        If strImage <> "" Then
            Dim pc As PrimeContainer = bar.oPC
            Dim layer As LayerContainer = Nothing
            If Not pc Is Nothing Then
                For Each lyr As LayerContainer In pc.oLayers
                    If lyr.sLayerName = "Grille" Then
                        layer = lyr
                        Exit For
                    End If
                Next
                If Not layer Is Nothing Then
                    For Each region As DrawRegion In layer.oPrimes
                        ' Every region in the bar's first Grille layer gets the same image file.
                        region.SetImage(strImage)
                    Next
                End If
            End If
        End If
    End Sub

    Public Overridable Sub DrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)

        ' Section 0 draws the mull normally.
        Me.IndexedDrawMull(mull, wg, wset, 0)

    End Sub

    Public Overridable Sub IndexedDrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset, ByVal DrawSection As Integer)

        Select Case DrawSection
            Case 100
            Case 101
            Case Is >= 10000
            Case Else
                ' Only UEF sync is checked here: UEF-synced mulls use DrawUEFMull, and all others
                ' draw themselves.
                If IsMullADPSynced(mull, ADPSyncLevels.UEFSync) Then
                    Me.DrawUEFMull(mull)
                Else
                    mull.DrawMe()
                End If
        End Select

    End Sub


    Public Overridable Sub SectionedDrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset, ByVal DrawSection As DrawingSection)

        ' The parametric path has no window of its own, so it borrows one adjacent to the mull to
        ' gather drawing parameters.
        If DrawSection.RunParametric Then
            'Run parametric for 3D visualizations
            Dim DrawingInfo As New DrawingInformation
            Dim window As AWindow = Nothing

            ' Neighbours are tried in the order left, top, right, bottom, and the first window of
            ' the first non-empty side is used. With no neighbour, nothing is drawn.
            If Not mull.LeftWindows Is Nothing AndAlso mull.LeftWindows.Count > 0 Then
                window = DirectCast(mull.LeftWindows(0), AWindow)
            ElseIf Not mull.TopWindows Is Nothing AndAlso mull.TopWindows.Count > 0 Then
                window = DirectCast(mull.TopWindows(0), AWindow)
            ElseIf Not mull.RightWindows Is Nothing AndAlso mull.RightWindows.Count > 0 Then
                window = DirectCast(mull.RightWindows(0), AWindow)
            ElseIf Not mull.BottomWindows Is Nothing AndAlso mull.BottomWindows.Count > 0 Then
                window = DirectCast(mull.BottomWindows(0), AWindow)
            End If

            If Not window Is Nothing Then
                DrawingInfo.Shape = window.Shape
                DrawingInfo.ProductType = GetDrawingProductType(window)
                ' Parameters come from the detail drawing named by the section's
                ' DetailsDrawingsID, not the normal drawing information.
                Me.GetDrawingInformationForDetailDrawing(window, DrawingInfo, DrawSection.DetailsDrawingsID)

                'Populate 3D Parameter Object...
                Dim Parameters As New ParametricItemList
                ' Each parameter keeps its name in sA. Float values go to f and every other type
                ' goes to sB as a string, the same fields DrawGrilleBar3D reads.
                For Each parameter As ParametricParameter In DrawingInfo.Parameters
                    If parameter.ValueType = ParametricParameter.ValueTypes.Float Then
                        Dim p3D As New ParametricItem
                        p3D.sA = parameter.Name
                        p3D.f = parameter.FloatValue
                        Parameters.Add(p3D)
                    Else
                        Dim p3D As New ParametricItem
                        p3D.sA = parameter.Name
                        p3D.sB = parameter.StringValue
                        Parameters.Add(p3D)
                    End If
                Next
                ' Only 3D sections are drawn; for a 2D parametric section the list is built and
                ' then dropped.
                If DrawSection.Is3D Then
                    DrawMull3D(mull, DrawSection, Parameters)
                End If
            End If

        Else
            ' Non-parametric sections follow the same numbering as IndexedDrawMull.
            Select Case DrawSection.DrawMeNumber
                Case 100
                Case 101
                Case Is >= 10000
                Case Else
                    If IsMullADPSynced(mull, ADPSyncLevels.UEFSync) Then
                        Me.DrawUEFMull(mull)
                    Else
                        mull.DrawMe()
                    End If
            End Select
        End If
    End Sub

#End Region


End Class
