' Provides geometry and drawing helpers for window assemblies: it sums window and mull widths over
' chosen window locations, looks up drawing offsets, measures segment angles, loads and shifts DXF
' layers, and reduces sets of line and arc components. Offset lookup runs in two stages.
' GetDrawingOffset fills a caller-held list once through GetWindowDrawingOffsets, which checks a
' shared cache keyed on five window attributes; on a miss it queries the window's data access,
' narrows the result through a fixed ladder of fallback matches and caches what it finds.
' GenerateGenericLayer first breaks arcs into 50 straight faces, so the layers it builds hold only
' DrawLine items. GetHalfPlanIntersectionComponents extends each line far in both directions,
' collects the crossings between all components, and passes them to GetPointOverlapParings and
' GetParedComponents to build its result.
Imports WeltaRia
Imports System
Imports System.IO
Imports WeltaRia.PKLibrary.ProjectParts
Imports System.Collections.Generic
Imports System.Math

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class BayBowGWHelpers
        ''' <summary>
        ''' Adds the width of every window whose location is in listLocations, plus each such
        ''' window's right mull. It then takes away the right mull of the last matching non-Middle
        ''' window visited that has one. RightMullWidth is overwritten, not summed. Example: Left
        ''' width 30 with mull 2, Middle width 40 with mull 2, Right width 30 with no mull, and all
        ''' three locations listed: 30+2+40+2+30 = 104, minus the Left mull 2, gives 102. A location
        ''' listed twice counts its windows twice.
        ''' </summary>
        Public Shared Function GetWidthByLocation(ByVal SourceWindowset As AWindowset, ByVal listLocations As List(Of StandardWindowLocations)) As Double
            ' The total is kept in Single precision and widened to Double only on return.
            Dim dResult As Single = 0
            Dim RightMullWidth As Single = 0
            For Each oWindow As AWindow In SourceWindowset.Windows
                For Each dLocation As StandardWindowLocations In listLocations
                    Select Case oWindow.WindowLocation
                        Case dLocation
                            dResult = dResult + oWindow.Width
                            ' "Is Nothing = False" is the test for a window that has a right mull;
                            ' windows without one add only their own width.
                            If oWindow.RightMull Is Nothing = False Then
                                ' Mulls of Middle windows are added to the total but are never the
                                ' one subtracted at the end.
                                If dLocation <> StandardWindowLocations.Middle Then
                                    RightMullWidth = oWindow.RightMull.Width
                                End If
                                dResult = dResult + oWindow.RightMull.Width
                            End If
                    End Select
                Next dLocation
            Next oWindow

            ' Only one mull width is taken away, whatever the number of matching windows; if no
            ' matching non-Middle window has a mull, this subtracts 0.
            dResult = dResult - RightMullWidth
            Return dResult
        End Function

        ''' <summary>
        ''' Works like GetWidthByLocation but adds only right mull widths, then subtracts the last
        ''' non-Middle matching mull. Example: a Left window with mull 2 and a Middle window with
        ''' mull 3, with both locations listed: 2+3 = 5, minus 2, gives 3. With no matching mulls
        ''' the result is 0.
        ''' </summary>
        Public Shared Function GetMullWidthByLocation(ByVal SourceWindowset As AWindowset, ByVal listLocations As List(Of StandardWindowLocations)) As Double
            Dim dResult As Single = 0
            Dim RightMullWidth As Single = 0
            For Each oWindow As AWindow In SourceWindowset.Windows
                For Each dLocation As StandardWindowLocations In listLocations

                    Select Case oWindow.WindowLocation
                        Case dLocation

                            ' Windows without a right mull add nothing here.
                            If oWindow.RightMull Is Nothing = False Then
                                If dLocation <> StandardWindowLocations.Middle Then
                                    RightMullWidth = oWindow.RightMull.Width
                                End If
                                dResult = dResult + oWindow.RightMull.Width
                            End If

                    End Select
                Next dLocation
            Next oWindow
            ' RightMullWidth holds the mull of the last matching non-Middle window visited, so the
            ' window order in SourceWindowset.Windows decides which mull is removed.
            dResult = dResult - RightMullWidth
            Return dResult
        End Function

    End Class
    Partial Public Class DrawingHelpers
        Inherits VSACommon
        ''' <summary>
        ''' Retrieves a drawing offset, either from the cache or from the extension library datbase
        ''' </summary>
        ''' <returns>Returns the drawing offset</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDrawingOffset(ByVal window As AWindow, ByVal OffsetBackendName As String, ByVal DefaultValue As Single, _
                                                ByRef lOffsets As DrawingOffsetList, ByRef OffsetCache As ZALDETIACacheGeneric(Of String, DrawingOffsetList)) As Single
            Dim Offset As DrawingOffset

            ' Assigning to the function name sets the return value, so DefaultValue is returned
            ' when no list can be obtained or the backend name has no match.
            GetDrawingOffset = DefaultValue

            ' lOffsets is ByRef: the first call fills the caller's variable, so later calls with
            ' the same variable skip the cache lookup. The caller must reset it to Nothing before
            ' asking about a window with different series, product type, base product type, shape
            ' or configuration.
            If lOffsets Is Nothing Then
                lOffsets = GetWindowDrawingOffsets(window, OffsetCache)
            End If

            If lOffsets Is Nothing = False Then
                ' Only the first entry FirstMatch returns is used, so the order of the list
                ' decides which offset wins when several share the backend name.
                Offset = lOffsets.FirstMatch(OffsetBackendName)

                If Offset Is Nothing = False Then
                    GetDrawingOffset = Offset.Value
                End If
            End If
        End Function

        ''' <summary>
        ''' Retrieves drawing offsets from either the shared cache or the extension databse
        ''' </summary>
        ''' <returns>A querey of all defined drawing offsets with the backend name.  This should be in a priority order. </returns>
        ''' <remarks> </remarks>
        Public Shared Function GetWindowDrawingOffsets(ByVal window As AWindow, ByRef OffsetCache As ZALDETIACacheGeneric(Of String, DrawingOffsetList)) As DrawingOffsetList
            Dim myOffsetCache As DrawingOffsetList
            ' The series ID, product type, base product type, shape and configuration read here
            ' are the five keys both for the cache and for the database query.
            Dim seriseID As Integer = window.SeriesID
            ' Series 0 is the generic series that each fallback tier tries after the window's own
            ' series.
            Dim drafDefault As Integer = 0
            Dim myProductType As ProductTypes = window.ProductType
            ' Default1 to Default4 are the zero values of their enums (Nothing converts to 0).
            ' Passing one in place of the window's value asks SubSet for rows stored under that
            ' zero value, which relaxes that key.
            Dim Default1 As ProductTypes = Nothing
            Dim myBaseProductType As ProductTypes = window.BaseProductType
            Dim Default2 As ProductTypes = Nothing
            Dim myShape As WindowTypes = window.Shape
            Dim Default3 As WindowTypes = Nothing
            Dim myConfig As ProductConfigurations = window.ProductConfiguration
            Dim Default4 As ProductConfigurations = Nothing
            ' Builds the cache key from the five values as integers joined by "|". For example,
            ' series 12, product type 3, base product type 1, shape 2 and configuration 0 give
            ' "12|3|1|2|0". Windows that agree on all five share one cache entry.
            Dim combinedKeys As String = seriseID & "|" & CInt(myProductType) & "|" & CInt(myBaseProductType) & "|" & CInt(myShape) & "|" & CInt(myConfig)
            Dim aQueery As DrawingOffsetList

            ' A cache hit returns at once, skipping the database and the fallback ladder.
            myOffsetCache = OffsetCache.GetData(combinedKeys)
            If myOffsetCache Is Nothing = False Then
                Return myOffsetCache
            End If

            'First try to get a perfect match
            aQueery = window.DataAccess.GetDrawingOffsets(seriseID, myProductType, myShape, myBaseProductType, myConfig)

            ' Rows of the window's own series, used by every fallback that keeps the series.
            Dim lDefaultSeries = aQueery.SubSetBySeries(seriseID)

            ' Rows stored under series 0, used by every fallback that relaxes the series to
            ' drafDefault.
            Dim lDefaultProducTypes = aQueery.SubSetBySeries(drafDefault)


            ' Exact match on all five keys. Count is read after each SubSet, so SubSet must return
            ' a list, never Nothing.
            myOffsetCache = aQueery.SubSet(seriseID, myProductType, myShape, myBaseProductType, myConfig)
            ' The ladder below relaxes one key, then two, three, four and finally all five. Within
            ' each level, dropping the configuration is tried first. The window's own series is
            ' generally tried before series 0. The first non-empty subset ends the search.
            If myOffsetCache.Count = 0 Then
                ' "myConfig <> Nothing" means the configuration is nonzero. When it is zero,
                ' dropping it would only repeat the search just made, so the
                ' configuration-dropping branches are skipped.
                If myConfig <> Nothing Then  'Now try to match without the product config
                    myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, myShape, myBaseProductType, Default4)
                End If
                If myOffsetCache.Count = 0 Then
                    'Now try to match without a specific shape
                    myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, Default3, myBaseProductType, myConfig)
                    If myOffsetCache.Count = 0 Then
                        'Now try to match without a specific base product type
                        myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, myShape, Default2, myConfig)
                        If myOffsetCache.Count = 0 Then
                            myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, myShape, myBaseProductType, myConfig)
                            If myOffsetCache.Count = 0 Then
                                myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, myShape, myBaseProductType, myConfig)
                                If myOffsetCache.Count = 0 Then
                                    ' Two-key level, configuration first: configuration with
                                    ' shape, base product type, product type, and then series.
                                    If myConfig <> Nothing Then   'Now try to match without the product config
                                        myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, Default3, myBaseProductType, Default4)
                                        If myOffsetCache.Count = 0 Then
                                            myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, myShape, Default2, Default4)
                                            If myOffsetCache.Count = 0 Then
                                                myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, myShape, myBaseProductType, Default4)
                                                If myOffsetCache.Count = 0 Then
                                                    myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, myShape, myBaseProductType, Default4)
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Two keys without touching the configuration, in this order:
                                    ' shape and base; product and shape; series and shape; product
                                    ' and base; series and base; series and product.
                                    If myOffsetCache.Count = 0 Then
                                        myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, Default3, Default2, myConfig)
                                        If myOffsetCache.Count = 0 Then
                                            myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, Default3, myBaseProductType, myConfig)
                                            If myOffsetCache.Count = 0 Then
                                                myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, Default3, myBaseProductType, myConfig)
                                                If myOffsetCache.Count = 0 Then
                                                    myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, myShape, Default2, myConfig)
                                                    If myOffsetCache.Count = 0 Then
                                                        myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, myShape, Default2, myConfig)
                                                        If myOffsetCache.Count = 0 Then
                                                            myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, myShape, myBaseProductType, myConfig)
                                                            If myOffsetCache.Count = 0 Then
                                                                ' Three-key level, configuration first:
                                                                ' configuration together with each pair of the other
                                                                ' keys, ordered as in the two-key level.
                                                                If myConfig <> Nothing Then   'Now try to match without the product config
                                                                    myOffsetCache = lDefaultSeries.SubSet(seriseID, myProductType, Default3, Default2, Default4)
                                                                    If myOffsetCache.Count = 0 Then
                                                                        myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, Default3, myBaseProductType, Default4)
                                                                        If myOffsetCache.Count = 0 Then
                                                                            myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, Default3, myBaseProductType, Default4)
                                                                            If myOffsetCache.Count = 0 Then
                                                                                myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, myShape, Default2, Default4)
                                                                                If myOffsetCache.Count = 0 Then
                                                                                    myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, myShape, Default2, Default4)
                                                                                    If myOffsetCache.Count = 0 Then
                                                                                        myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, myShape, myBaseProductType, Default4)
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                                ' Three keys without the configuration: product,
                                                                ' shape and base; series, shape and base; series,
                                                                ' product and shape; series, product and base.
                                                                If myOffsetCache.Count = 0 Then
                                                                    myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, Default3, Default2, myConfig)
                                                                    If myOffsetCache.Count = 0 Then
                                                                        myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, Default3, Default2, myConfig)
                                                                        If myOffsetCache.Count = 0 Then
                                                                            myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, Default3, myBaseProductType, myConfig)
                                                                            If myOffsetCache.Count = 0 Then
                                                                                myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, myShape, Default2, myConfig)
                                                                                If myOffsetCache.Count = 0 Then
                                                                                    ' Four-key level with the configuration dropped: it
                                                                                    ' keeps only one of product type, base product type,
                                                                                    ' shape or series in turn.
                                                                                    If myConfig <> Nothing Then   'Now try to match without the product config
                                                                                        myOffsetCache = lDefaultSeries.SubSet(seriseID, Default1, Default3, Default2, Default4)
                                                                                        If myOffsetCache.Count = 0 Then
                                                                                            myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, myProductType, Default3, Default2, Default4)
                                                                                            If myOffsetCache.Count = 0 Then
                                                                                                myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, Default3, myBaseProductType, Default4)
                                                                                                If myOffsetCache.Count = 0 Then
                                                                                                    myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, myShape, Default2, Default4)
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    ' Last resort: series 0 with every key at its zero
                                                                                    ' value, first keeping the window's configuration
                                                                                    ' and then dropping it too.
                                                                                    If myOffsetCache.Count = 0 Then
                                                                                        'no need to go deeper
                                                                                        myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, Default3, Default2, myConfig)
                                                                                        If myOffsetCache.Count = 0 Then
                                                                                            myOffsetCache = lDefaultProducTypes.SubSet(drafDefault, Default1, Default3, Default2, Default4)
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The result is stored even when the whole ladder ends with an empty list, and the
            ' same list object is returned to the caller.
            OffsetCache.AddData(myOffsetCache, combinedKeys)
            Return myOffsetCache
        End Function

        ''' <summary>
        ''' Angle of a line segment from its start point toward its end point; see the coordinate
        ''' overload for the range and the quadrant rules.
        ''' </summary>
        Public Shared Function GetAngle(ByVal oLine As LineSegment) As Double
            Return GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        End Function

        ''' <summary>
        ''' Uses the grille bar's drawn coordinates, not any other stored coordinates it may have.
        ''' </summary>
        Public Shared Function GetAngle(ByVal oGB As GrilleBar) As Double
            Return GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        End Function

        ''' <summary>
        ''' Returns the direction from start to end in radians, in the range 0 up to but not
        ''' including 2π, counted counterclockwise from the positive X axis. Example: (0,0) to
        ''' (-1,1) gives a reference angle of atan(1) = π/4. Start X is larger and start Y is
        ''' smaller, so the result is π - π/4 = 3π/4.
        ''' </summary>
        Public Shared Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
            Dim dblAng As Double

            ' X values equal to 8 decimals count as vertical, which avoids dividing by a zero X
            ' difference. Equal start and end points land here too and give 3π/2.
            If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
                If TempStartY < TempEndY Then
                    dblAng = PI / 2
                Else
                    dblAng = (3 * PI) / 2
                End If
            Else
                ' Atan of the absolute slope gives the reference angle in [0, π/2). The sign tests
                ' below then place it in the right quadrant.
                dblAng = Atan(Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
                If (CDbl(TempStartX) < CDbl(TempEndX)) Then
                    If (CDbl(TempStartY) < CDbl(TempEndY)) Then
                        dblAng = dblAng
                    Else
                        ' A horizontal segment going right lands here with a reference angle of 0
                        ' and gives 2π, which the loop below brings back to 0.
                        dblAng = (2 * PI) - (dblAng)
                    End If
                Else
                    If (CDbl(TempStartY) < CDbl(TempEndY)) Then
                        dblAng = PI - (dblAng)
                    Else
                        dblAng = PI + (dblAng)
                    End If
                End If
            End If

            ' Folds results of 2π or more back into range; in practice this turns the 2π of a
            ' rightward horizontal segment into 0.
            While dblAng >= 2 * PI
                dblAng = dblAng - (2 * PI)
            End While

            Return dblAng
        End Function

        ''' <summary>
        ''' Reads a DXF file into a list of PrimeContainer objects. It returns Nothing when the file
        ''' does not exist, when the renderer returns nothing or an empty list, or when any
        ''' exception is thrown along the way.
        ''' </summary>
        Public Shared Function LoadDXFToPrimeContainer(dxfPath As String) As ArrayList
            Dim stream As StreamReader = Nothing
            Try
                Dim oFile As New FileInfo(dxfPath)
                If oFile.Exists Then
                    stream = File.OpenText(dxfPath)
                    Dim oDXFPC As ArrayList = New DorroTo.RenderControl.DrawDXF.RenderDXF().RenderDXFDrawing(stream)
                    If Not oDXFPC Is Nothing AndAlso oDXFPC.Count > 0 Then
                        For Each oContainer As DorroTo.RenderControl.Primes.PrimeContainer In oDXFPC
                            For Each layer As DorroTo.RenderControl.Primes.LayerContainer In oContainer.oLayers
                                For i As Integer = 0 To layer.oPrimes.Count - 1
                                    ' Every prime is cast to ADrawItems. A prime of another type
                                    ' throws, and the Catch below turns that into a Nothing
                                    ' result.
                                    Dim oDI As DorroTo.RenderControl.Primes.ADrawItems = CType(layer.oPrimes(i), DorroTo.RenderControl.Primes.ADrawItems)
                                    If TypeOf (oDI) Is DorroTo.RenderControl.Primes.DrawArc Then
                                        Dim da As DorroTo.RenderControl.Primes.DrawArc = CType(oDI, DorroTo.RenderControl.Primes.DrawArc)

                                    End If

                                Next
                            Next
                        Next
                        ' The reader is closed and cleared before returning, so the Finally block
                        ' does not close it a second time.
                        stream.Close()
                        stream = Nothing
                        Return oDXFPC
                    End If
                End If
            Catch ex As Exception
                ' Every exception, whether it comes from opening the file or from rendering, is
                ' swallowed here and reported only as a Nothing result.
                Return Nothing
            Finally
                ' Closes the reader on the paths that did not close it already, including an empty
                ' render result and an exception.
                If stream IsNot Nothing Then stream.Close()
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns new layers with the same names, holding the DrawLine and DrawArc primes of
        ''' oLayers with their coordinates shifted by the given amounts. Primes of any other type
        ''' are left out of the result. Example: a line from (1,2) to (3,4) shifted by (10,-1)
        ''' becomes (11,1) to (13,3).
        ''' </summary>
        Public Shared Function TranslateLayers(ByVal translationX As Single, ByVal translationY As Single, ByVal oLayers As ArrayList) As ArrayList
            Dim downLayers As New ArrayList()
            For Each l As DorroTo.RenderControl.Primes.LayerContainer In oLayers
                Dim oLayer As New DorroTo.RenderControl.Primes.LayerContainer(l.sLayerName)
                For Each item As Object In l.oPrimes
                    Dim fullName As String = item.[GetType]().ToString()
                    ' Matching uses the full type name, so only these two exact types are handled,
                    ' not types derived from them.
                    Select Case fullName
                        Case "DorroTo.RenderControl.Primes.DrawLine"
                            Dim dl As DorroTo.RenderControl.Primes.DrawLine = DirectCast(item, DorroTo.RenderControl.Primes.DrawLine)
                            dl.X1 += translationX
                            dl.X2 += translationX
                            dl.Y1 += translationY
                            dl.Y2 += translationY
                            oLayer.oPrimes.Add(dl)
                        Case "DorroTo.RenderControl.Primes.DrawArc"
                            Dim da As DorroTo.RenderControl.Primes.DrawArc = DirectCast(item, DorroTo.RenderControl.Primes.DrawArc)
                            ' Only the arc's center moves; its radius and angles are left as they
                            ' were, since a translation does not change them.
                            da.CenterX += translationX
                            da.CenterY += translationY
                            oLayer.oPrimes.Add(da)
                    End Select
                Next
                downLayers.Add(oLayer)
            Next
            Return downLayers
        End Function

        ''' <summary>
        ''' Builds one named layer from the DrawLine primes of the components. Any other prime type
        ''' a component produces is dropped.
        ''' </summary>
        Public Shared Function GenerateGenericLayer(LayerName As String, SourceComponents As IComponent()) As DorroTo.RenderControl.Primes.LayerContainer
            Dim oLayer As New DorroTo.RenderControl.Primes.LayerContainer(LayerName)
            For Each cmp As IComponent In SourceComponents
                Select Case cmp.ComponentType
                    Case ComponentTypes.Radius
                        ' Arcs are first broken into 50 straight faces, so they reach the layer as
                        ' lines, not as arc primes.
                        For Each tcmp As IComponent In CType(cmp, RadiusComponent).ConvertToPolyLine(50)
                            For Each itm As Object In tcmp.GenerateGeneralPrimeList()
                                ' "GetType Is" is an exact type test, so primes of a derived line
                                ' type are skipped.
                                If itm.GetType Is GetType(DorroTo.RenderControl.Primes.DrawLine) Then
                                    Dim dl As DorroTo.RenderControl.Primes.DrawLine = CType(itm, DorroTo.RenderControl.Primes.DrawLine)
                                    oLayer.AddPrime(dl)
                                End If
                            Next
                        Next
                    Case Else
                        For Each itm As Object In cmp.GenerateGeneralPrimeList()
                            If itm.GetType Is GetType(DorroTo.RenderControl.Primes.DrawLine) Then
                                Dim dl As DorroTo.RenderControl.Primes.DrawLine = CType(itm, DorroTo.RenderControl.Primes.DrawLine)
                                oLayer.AddPrime(dl)
                            End If
                        Next
                End Select
            Next
            Return oLayer
        End Function

        ''' <summary>
        ''' Approximates an arc centered on the origin with FaceCount chords, each spanning
        ''' |SweepAngle|/FaceCount radians, from StartAngle counterclockwise. A negative sweep is
        ''' therefore drawn as a positive one. Example: StartAngle 0, SweepAngle π/2, Radius 10,
        ''' FaceCount 2 give the points (10,0), (7.07,7.07) and (0,10). With a FaceCount of 0 the
        ''' loop runs zero times and an empty array is returned.
        ''' </summary>
        Public Shared Function ConvertRadiusLineToPolyLine(StartAngle As Double, SweepAngle As Double, Radius As Double, FaceCount As Integer) As LineComponent()
            Dim oLL As New List(Of LineComponent)
            Dim Step1 As Double
            Step1 = Abs(SweepAngle) / FaceCount
            For i As Integer = 0 To FaceCount - 1
                oLL.Add(New LineComponent(New PointD(Cos(StartAngle + Step1 * i) * Radius, Sin(StartAngle + Step1 * i) * Radius), _
                                          New PointD(Cos(StartAngle + Step1 * (1 + i)) * Radius, Sin(StartAngle + Step1 * (1 + i)) * Radius)))
            Next
            Return oLL.ToArray
        End Function

        ''' <summary>
        ''' TestComponents may hold only Line and Radius components, and each object only once. Any
        ''' other type gets no entry in dicComponents, so the lookup below throws; a repeated object
        ''' makes dicComponents.Add throw.
        ''' </summary>
        Public Shared Function GetHalfPlanIntersectionComponents(TestComponents As IComponent()) As IComponent()
            Dim MultiplierList() As Integer = {1, 2, 5, 10, 25}
            Dim iCount As Integer
            Dim arComponents As New List(Of IComponent)
            Dim arHalfPlanIntersectionPoints As New List(Of PointD)
            Dim dicComponents As New Dictionary(Of IComponent, PointD())
            Dim dicHalfPlantIntersectionComponents As New List(Of IComponent)
            Dim arHalfPlanComponents As New List(Of IComponent)
            Dim arHalfPlanPoints As New List(Of PointD)
            Dim arPointCrossingParings As New List(Of PointComponentsParing)

            For Each oCmp As IComponent In TestComponents
                Select Case oCmp.ComponentType
                    Case ComponentTypes.Line
                        Dim arPoly As New List(Of PointD)
                        Dim oVector As New VectorComponent()
                        oVector.GenerateFromStartPointEndPoint(oCmp.StartPoint, oCmp.EndPoint)
                        ' The loop runs once with Factor 1, so a line is sampled only at its
                        ' midpoint. Example: (0,0) to (4,0) is sampled at (2,0).
                        For Factor As Integer = 1 To 1
                            oVector.Magnitude = CType(oCmp, LineComponent).Length / 2 * Factor
                            arPoly.Add(oVector.GetDestinationPoint(oCmp.StartPoint))
                        Next
                        dicComponents.Add(oCmp, arPoly.ToArray)
                    Case ComponentTypes.Radius
                        Dim arPoly As New List(Of PointD)
                        Dim arLines() As LineComponent = CType(oCmp, RadiusComponent).ConvertToPolyLine(1)
                        ' An arc is sampled at the end point of every segment ConvertToPolyLine(1)
                        ' returns except the last one.
                        For LineCount As Integer = 0 To UBound(arLines) - 1
                            arPoly.Add(arLines(LineCount).EndPoint)
                        Next
                        dicComponents.Add(oCmp, arPoly.ToArray)
                End Select
                Select Case oCmp.ComponentType
                    Case ComponentTypes.Line
                        Dim cmp As New LineComponent(CType(oCmp, LineComponent))
                        Dim oVector As New VectorComponent()
                        Dim vlength As Double
                        ' Each line copy is stretched 10000 units beyond both ends so that it
                        ' behaves like an unbounded line. Example: (0,0) to (4,0) becomes
                        ' (-10000,0) to (10004,0).
                        vlength = 10000
                        oVector.GenerateFromStartPointEndPoint(cmp.StartPoint, cmp.EndPoint)
                        oVector.GenerateFromMagnitudeAndDirection(vlength, oVector.Direction)
                        cmp.EndPoint = oVector.GetDestinationPoint(cmp.EndPoint)
                        ' Adding π reverses the direction, so the start point is pushed backward
                        ' along the line. Arcs, by contrast, are copied without any change.
                        oVector.GenerateFromMagnitudeAndDirection(vlength, oVector.Direction + PI)
                        cmp.StartPoint = oVector.GetDestinationPoint(cmp.StartPoint)

                        arHalfPlanComponents.Add(cmp)
                    Case ComponentTypes.Radius
                        Dim cmp As New RadiusComponent(CType(oCmp, RadiusComponent))
                        arHalfPlanComponents.Add(cmp)
                End Select
            Next
            For iCount = 0 To arHalfPlanComponents.Count - 1
                For iCount2 As Integer = 0 To arHalfPlanComponents.Count - 1
                    ' Each pair is tested in both orders; the 0.001 tolerance check below drops
                    ' the duplicate points this produces.
                    If iCount <> iCount2 Then
                        For Each oPt As PointD In arHalfPlanComponents(iCount).GetIntersectionPoints(arHalfPlanComponents(iCount2))
                            Dim blnExcute As Boolean = False
                            For Each oPointCompare As PointD In arHalfPlanPoints
                                ' A point counts as already collected when both its X and Y are
                                ' within 0.001 of a stored point.
                                If Math.Abs(oPointCompare.X - oPt.X) < 0.001 And Math.Abs(oPointCompare.Y - oPt.Y) < 0.001 Then
                                    blnExcute = True
                                    Exit For
                                End If
                            Next
                            If blnExcute = False Then
                                arHalfPlanPoints.Add(oPt)
                            End If
                        Next
                    End If
                Next
            Next
            ' From here on, iCount holds the number of extended components, and each value from
            ' GetPointOverlapParings is compared against it.
            iCount = arHalfPlanComponents.Count
            For Each cmp As IComponent In TestComponents
                Dim Excute As Boolean = True
                ' A component is kept only when every one of its sample points pairs with a value
                ' equal to iCount. A component with no sample points is always kept, because this
                ' loop then never runs.
                For Each oPointParing As KeyValuePair(Of PointD, Integer) In GetPointOverlapParings(dicComponents(cmp), arHalfPlanComponents.ToArray)
                    If oPointParing.Value <> iCount Then
                        Excute = False
                        Exit For
                    End If
                Next
                If Excute = True Then
                    dicHalfPlantIntersectionComponents.Add(cmp)
                End If
            Next

            ' Only crossing points whose value equals iCount are used. For each one, the kept
            ' components on which the point lies are gathered.
            For Each oParing As KeyValuePair(Of PointD, Integer) In GetPointOverlapParings(arHalfPlanPoints.ToArray, arHalfPlanComponents.ToArray)
                If oParing.Value = iCount Then
                    Dim arComponentParings As New List(Of IComponent)
                    For Each cmp As IComponent In dicHalfPlantIntersectionComponents
                        If cmp.IsPointOnLine(oParing.Key) = True Then
                            Dim blnCopyExist As Boolean = False
                            For Each cmpParings As IComponent In arComponentParings
                                If Math.Abs(cmpParings.StartPoint.X - cmp.StartPoint.X) < 0.001 And
                                    Math.Abs(cmpParings.StartPoint.Y - cmp.StartPoint.Y) < 0.001 And
                                    Math.Abs(cmpParings.EndPoint.X - cmp.EndPoint.X) < 0.001 And
                                    Math.Abs(cmpParings.EndPoint.Y - cmp.EndPoint.Y) < 0.001 Then
                                    ' A match with a different component type ends the search
                                    ' without marking a copy, so the component is still added.
                                    If cmp.ComponentType <> cmpParings.ComponentType Then
                                        Exit For
                                    Else
                                        Select Case cmp.ComponentType
                                            Case ComponentTypes.Radius
                                                ' Two arcs with matching end points count as one
                                                ' only when their centers and radii also match
                                                ' within 0.001. Lines count as one on matching end
                                                ' points alone.
                                                If Math.Abs(CType(cmp, RadiusComponent).CenterPoint.X - CType(cmpParings, RadiusComponent).CenterPoint.X) < 0.001 And
                                                    Math.Abs(CType(cmp, RadiusComponent).CenterPoint.Y - CType(cmpParings, RadiusComponent).CenterPoint.Y) < 0.001 Then
                                                    If Math.Abs(CType(cmp, RadiusComponent).Radius - CType(cmpParings, RadiusComponent).Radius) < 0.001 Then
                                                        blnCopyExist = True
                                                    End If
                                                End If
                                            Case Else
                                                blnCopyExist = True
                                        End Select
                                        ' The first candidate with the same type and matching end
                                        ' points decides; later entries are not compared.
                                        Exit For
                                    End If
                                End If
                            Next
                            If blnCopyExist = False Then
                                arComponentParings.Add(cmp)
                            End If
                        End If
                    Next
                    arPointCrossingParings.Add(New PointComponentsParing(oParing.Key, arComponentParings))
                End If
            Next
            ' The pairings and the extended components, not the original ones, are passed on to
            ' build the returned array.
            arComponents.AddRange(GetParedComponents(arPointCrossingParings.ToArray, arHalfPlanComponents.ToArray))
            Return arComponents.ToArray
        End Function

        ''' <summary>
        ''' Returns fresh copies of the line and radius components that no other component covers.
        ''' Components of any other type are always left out. Example with A = (0,0)-(10,0), B =
        ''' (2,0)-(5,0) and C an equal separate copy of A: B is dropped because A covers it, C is
        ''' dropped, and the result holds one copy of A.
        ''' </summary>
        Public Shared Function SimplifyComponentList(SourceComponents As IComponent()) As IComponent()
            Dim arComponents As New List(Of IComponent)
            Dim blnCopy As Boolean
            For Each oCmp As IComponent In SourceComponents
                blnCopy = True
                Dim blnPassedSelf As Boolean = False
                For Each oCmpTest As IComponent In SourceComponents
                    ' The reference comparison skips only the component itself, so a separate but
                    ' equal copy still counts as covering it; of equal copies the first is kept.
                    If oCmp Is oCmpTest Then blnPassedSelf = True
                    If oCmp Is oCmpTest = False Then
                        If oCmp.ComponentType = ComponentTypes.Line And oCmpTest.ComponentType = ComponentTypes.Line Then
                            ' A line is dropped when both its end points lie on another line.
                            If oCmpTest.IsPointOnLine(oCmp.StartPoint) = True And oCmpTest.IsPointOnLine(oCmp.EndPoint) Then
                                ' Once self has been passed, a covering line drops oCmp only if
                                ' oCmp does not cover it back; mutual covering then keeps the
                                ' earlier of the two. Before self, any covering line drops oCmp.
                                If Not blnPassedSelf Or Not (oCmp.IsPointOnLine(oCmpTest.StartPoint) = True And oCmp.IsPointOnLine(oCmpTest.EndPoint)) Then
                                    blnCopy = False
                                End If
                            End If
                        ElseIf oCmp.ComponentType = ComponentTypes.Radius And oCmpTest.ComponentType = ComponentTypes.Radius Then
                            If Math.Abs(CType(oCmp, RadiusComponent).CenterPoint.X - CType(oCmpTest, RadiusComponent).CenterPoint.X) < 0.001 And
                                Math.Abs(CType(oCmp, RadiusComponent).CenterPoint.Y - CType(oCmpTest, RadiusComponent).CenterPoint.Y) < 0.001 Then
                                If Math.Abs(CType(oCmp, RadiusComponent).Radius - CType(oCmpTest, RadiusComponent).Radius) < 0.001 Then
                                    ' An arc is dropped when another arc with the same center and
                                    ' radius spans its angle range, allowing 0.001 of slack.
                                    If CType(oCmp, RadiusComponent).StartAngle >= CType(oCmpTest, RadiusComponent).StartAngle - 0.001 And
                                    CType(oCmp, RadiusComponent).EndAngle <= CType(oCmpTest, RadiusComponent).EndAngle + 0.001 Then
                                        ' The same ordering rule as for lines applies: after self,
                                        ' only an arc that oCmp does not span back removes it.
                                        If Not blnPassedSelf Or Not (CType(oCmpTest, RadiusComponent).StartAngle >= CType(oCmp, RadiusComponent).StartAngle - 0.001 And
                                        CType(oCmpTest, RadiusComponent).EndAngle <= CType(oCmp, RadiusComponent).EndAngle + 0.001) Then
                                            blnCopy = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' New objects are built from the survivors, so the returned array holds no
                ' references to the input components.
                If blnCopy = True Then
                    Select Case oCmp.ComponentType
                        Case ComponentTypes.Line
                            arComponents.Add(New LineComponent(CType(oCmp, LineComponent)))
                        Case ComponentTypes.Radius
                            arComponents.Add(New RadiusComponent(CType(oCmp, RadiusComponent)))
                    End Select
                End If
            Next
            Return arComponents.ToArray
        End Function
    End Class

End Class
