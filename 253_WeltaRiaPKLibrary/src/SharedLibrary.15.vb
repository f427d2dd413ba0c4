Imports System.Drawing.Drawing2D
Imports ZALDETIA.DataLibrary
Imports ZALDETIA.Interfaces
Imports System.Math
Imports System.Drawing
Imports ZALDETIA.ParadigmInterfaces

Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary

#Region "Class: CalcComLengthHelpers"
    Partial Public Class CalcComLengthHelpers
        Inherits WeltaRia.VSACommon

#Region "Construcors"
#End Region

#Region "Properties"
#End Region

#Region "Methods"

#Region "Shared Methods"

        ''' <summary>
        ''' All options off: frame layers only, no combining or clockwise sort.
        ''' </summary>
        Public Shared Function GetOuterSegments(ByVal ListOfWindows As ArrayList) As ArrayList
            Return GetOuterSegments(ListOfWindows, False, False, False)
        End Function

        ''' <summary>
        ''' Every non-Nothing entry must be an AWindow: GetListOfWindowFromArrayList throws on
        ''' anything else, outside the per-window Try.
        ''' </summary>
        Public Shared Function GetOuterSegments(ByVal ListOfWindows As ArrayList, _
                                                ByVal CombinePrimes As Boolean, _
                                                ByVal SortClockwise As Boolean,
                                                ByVal UseADPIfAvailable As Boolean) As ArrayList

            Dim windowList As List(Of AWindow) = GetListOfWindowFromArrayList(ListOfWindows)
            Dim primeList As ArrayList = New ArrayList              'holds the prime objects for the function
            Dim i, j As Integer
            Dim oMull As Mull

            For i = 0 To ListOfWindows.Count - 1
                ' An exception abandons the rest of that window only; primes already added for it
                ' stay in primeList.
                Try
                    Dim oWin As AWindow = ListOfWindows.Item(i)
                    Dim PC As New Controls.RenderControl.Primes.PrimeContainer
                    ' When the ADP is used, its layers replace the frame layer.
                    If UseADPIfAvailable And Not oWin.ADP Is Nothing Then
                        Dim ASP As New GeneralShapeParametric(DirectCast(oWin.ADP, IAdvancedDrawingParametric))
                        For Each aLayer As Controls.RenderControl.Primes.LayerContainer In ASP.DrawMeLayers
                            PC.AddLayer(aLayer)
                        Next
                    Else
                        'For now this generalized method defaults to using the framelayer.
                        'We may wish to create other default framelayers for the sake of 'primantics'
                        Dim aFrameLayer = SharedLibrary.DrawingHelpers.GetFrameLayer(oWin)
                        If aFrameLayer IsNot Nothing Then PC.AddLayer(aFrameLayer)
                    End If

                    primeList.Add(PC)
                    'we now populate the outer primes
                    Dim outerPrimes As New Controls.RenderControl.Primes.PrimeContainer
                    For j = 0 To oWin.LeftMulls.Count - 1
                        oMull = oWin.LeftMulls(j)
                        If IncludeMullInOuterSegment(windowList, oMull) = True Then
                            ' ADP layers of all included mulls of a window go into one container,
                            ' added only if it ends up non-empty. An ADP that is not an
                            ' AAdvacnedDrawingParametric throws and skips the rest of the window.
                            If (UseADPIfAvailable And Not oMull.ADP Is Nothing) Then
                                For Each aLayer As Controls.RenderControl.Primes.LayerContainer In DirectCast(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers
                                    outerPrimes.AddLayer(aLayer)
                                Next
                            Else
                                ' Without an ADP the mull's own prime container is added as a
                                ' separate entry.
                                primeList.Add(oMull.oPC)
                            End If
                        End If
                    Next
                    'next, check the right mulls
                    For j = 0 To oWin.RightMulls.Count - 1
                        oMull = oWin.RightMulls(j)
                        If IncludeMullInOuterSegment(windowList, oMull) = True Then
                            If (UseADPIfAvailable And Not oMull.ADP Is Nothing) Then
                                For Each aLayer As Controls.RenderControl.Primes.LayerContainer In DirectCast(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers
                                    outerPrimes.AddLayer(aLayer)
                                Next
                            Else
                                primeList.Add(oMull.oPC)
                            End If
                        End If
                    Next
                    'now the top mulls
                    For j = 0 To oWin.TopMulls.Count - 1
                        oMull = oWin.TopMulls(j)
                        If IncludeMullInOuterSegment(windowList, oMull) = True Then
                            If (UseADPIfAvailable And Not oMull.ADP Is Nothing) Then
                                For Each aLayer As Controls.RenderControl.Primes.LayerContainer In DirectCast(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers
                                    outerPrimes.AddLayer(aLayer)
                                Next
                            Else
                                primeList.Add(oMull.oPC)
                            End If
                        End If
                    Next
                    'next up, the bottom mulls
                    For j = 0 To oWin.BottomMulls.Count - 1
                        oMull = oWin.BottomMulls(j)
                        If IncludeMullInOuterSegment(windowList, oMull) = True Then
                            If (UseADPIfAvailable And Not oMull.ADP Is Nothing) Then
                                For Each aLayer As Controls.RenderControl.Primes.LayerContainer In DirectCast(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers
                                    outerPrimes.AddLayer(aLayer)
                                Next
                            Else
                                primeList.Add(oMull.oPC)
                            End If
                        End If
                    Next
                    If outerPrimes.oLayers.Count > 0 Then primeList.Add(outerPrimes)
                Catch   'this catch allows us to continue processing on an 'item-not-in-collection' error
                End Try
            Next i

            Return Controls.RenderControl.Primes.PrimeHelper.GetOuterPrimes(primeList, CombinePrimes, SortClockwise, 0.02F, 0.005F)
        End Function

        ''' <summary>
        ''' Null or empty input gives an empty list. Only line and radius components produce primes;
        ''' other types are skipped.
        ''' </summary>
        Public Shared Function GetOuterSegments(ByVal SourceWindowlist As List(Of AWindow)) As ArrayList
            Dim OuterPrimeList As New ArrayList
            Dim PerimeterComponentList As New List(Of IComponent)

            If SourceWindowlist IsNot Nothing AndAlso SourceWindowlist.Count > 0 Then
                PerimeterComponentList = AAdvacnedDrawingParametric.GetWindowlistPerimeterComponents(SourceWindowlist)

                For Each pComponent As IComponent In PerimeterComponentList
                    Select Case pComponent.ComponentType
                        Case ComponentTypes.Line
                            Dim pLineComponent As LineComponent = TryCast(pComponent, LineComponent)
                            If pLineComponent IsNot Nothing Then
                                Dim TempPrime As Controls.RenderControl.Primes.DrawLine = pLineComponent.GeneratePrime
                                OuterPrimeList.Add(TempPrime)
                            End If
                        Case ComponentTypes.Radius
                            Dim pRadiusComponent As RadiusComponent = TryCast(pComponent, RadiusComponent)
                            If pRadiusComponent IsNot Nothing Then
                                ' Arcs with negative sweep are reversed, so every arc in the
                                ' result runs with a sweep of zero or more.
                                If pRadiusComponent.SweepAngle < 0 Then
                                    pRadiusComponent = pRadiusComponent.GenerateReverseLine
                                End If

                                Dim TempPrime As Controls.RenderControl.Primes.DrawArc = pRadiusComponent.GeneratePrime
                                OuterPrimeList.Add(TempPrime)
                            End If
                    End Select
                Next
            End If

            Return OuterPrimeList
        End Function

        ''' <summary>
        ''' Returns an empty array, never Nothing, for no windows or a failed clipper operation.
        ''' </summary>
        Public Shared Function GetOuterPrimes(ByVal sourceWindows As IList(Of AWindow), ByVal clipperInfo As PKLibrary.PkGeometry.IClipperScale) _
                                              As IList(Of Controls.RenderControl.Primes.ADrawItems)

            If (sourceWindows Is Nothing) OrElse (sourceWindows.Count = 0) Then
                Return New Controls.RenderControl.Primes.ADrawItems() {}
            End If

            'Build a collection of collections of edges.  Edges of each collection
            'represent the perimeter path of the shape
            Dim shapeEdges As IEnumerable(Of IEnumerable(Of PkGeometry.AEdge)) = PkGeometry.EdgeFactory.BuildCollectionsOfEdges(sourceWindows, clipperInfo)

            'Because we are actually rendering what we create, make sure the edge path orientation is correct
            'for clockwise sorting by bottom-left point of every shape perimeter.
            PkGeometry.EdgeFactory.OrientEdgesForEachShape(shapeEdges, PKLibrary.PkGeometry.ShapeEdgeOrientation.ClockwiseBottomLeft)

            'Use clipper to process the perimeter edges and find the outer perimeter
            Dim perimeterOp As New PkGeometry.ParadigmClipper.PerimeterOperation(clipperInfo, shapeEdges)

            If perimeterOp.Execute Then
                'If the operation succeeds, then we take the result which should be
                'a collection of paths that describe the outer perimeter
                Dim segments As IEnumerable(Of PKLibrary.PkGeometry.AEdge) = perimeterOp.Result

                'Now, because of what we must do to make the future 'offset' process easier
                'we have to go through each potential perimeter (there is really only ever ONE)
                'and we organize all of the edges to be oriented to a 'prime-ntic' orientation, or
                'a path that is counter-clockwise starting with its bottom-left edge
                PKLibrary.PkGeometry.EdgeFactory.OrientEdges(segments, PKLibrary.PkGeometry.ShapeEdgeOrientation.CommonPrime)

                'Prepare the primes for rendering
                Return PkGeometry.ParadigmClipper.ToPrimes(segments)
            End If

            Return New Controls.RenderControl.Primes.ADrawItems() {}

        End Function

        ''' <summary>
        ''' All windows are scaled with the first window's DataAccess.
        ''' </summary>
        Public Shared Function GetOuterPrimes(ByVal sourceWindows As IList(Of AWindow)) As IList(Of Controls.RenderControl.Primes.ADrawItems)
            If (sourceWindows Is Nothing) OrElse (sourceWindows.Count = 0) Then
                Return New Controls.RenderControl.Primes.ADrawItems() {}
            End If

            Dim windowWorkaround As IList(Of AWindow) = sourceWindows


            'A future refactor must be done to avoid the assumption that the DataAccess object
            'will be the same for all windows; for now the first is used to build the clipper instance
            Dim clipperDataAccess As New PKLibrary.PkGeometry.ClipperScaleData(sourceWindows.First.DataAccess)
            Return GetOuterPrimes(windowWorkaround, New PKLibrary.PkGeometry.ParadigmClipper(clipperDataAccess))
        End Function

        ''' <summary>
        ''' True only when the mull is a left mull of one listed window and a right mull of another,
        ''' or a top mull of one and a bottom mull of another, i.e. it lies between two windows of
        ''' the list. Nothing or an empty list gives False; the search stops at the first such pair.
        ''' </summary>
        Public Shared Function IncludeMullInOuterSegment(ByVal SourceWindowlist As ICollection(Of AWindow), ByVal SourceMull As Mull) As Boolean
            Dim LeftMullCount, RightMullCount, TopMullCount, BottomMullCount As Integer
            Dim OuterSegmentMullPresent As Boolean = False

            If SourceWindowlist IsNot Nothing AndAlso SourceWindowlist.Count > 0 Then
                For Each Window As AWindow In SourceWindowlist
                    Dim StrictContains As Boolean = True
                    ' StrictContains is always True, so each test is just Contains. Through the
                    ' ElseIf chain a window counts once, in the first of left, right, top, bottom
                    ' that holds the mull.
                    If StrictContains = Window.LeftMulls.Contains(SourceMull) Then
                        LeftMullCount += 1
                    ElseIf StrictContains = Window.RightMulls.Contains(SourceMull) Then
                        RightMullCount += 1
                    ElseIf StrictContains = Window.TopMulls.Contains(SourceMull) Then
                        TopMullCount += 1
                    ElseIf StrictContains = Window.BottomMulls.Contains(SourceMull) Then
                        BottomMullCount += 1
                    End If
                    If LeftMullCount >= 1 AndAlso RightMullCount >= 1 Then OuterSegmentMullPresent = True
                    If TopMullCount >= 1 AndAlso BottomMullCount >= 1 Then OuterSegmentMullPresent = True
                    If OuterSegmentMullPresent Then Exit For
                Next
            End If

            Return OuterSegmentMullPresent

        End Function
        ''' <summary>
        ''' Forwards to the ICollection overload after converting the list.
        ''' </summary>
        <Obsolete("This method is deprecated, use IncludeMullInOuterSegment(ByVal SourceWindowlist As List(Of AWindow), ByVal SourceMull As Mull) instead.")>
        Public Shared Function IncludeMullInOuterSegment(ByVal ListOfWindows As ArrayList, ByVal oMull As Mull) As Boolean
            Dim WindowList As List(Of AWindow) = GetListOfWindowFromArrayList(ListOfWindows)
            Return IncludeMullInOuterSegment(WindowList, oMull)
        End Function


        ''' <summary>
        ''' Nothing entries are dropped; an entry of any other type throws at CType.
        ''' </summary>
        Private Shared Function GetListOfWindowFromArrayList(ByVal originalList As ArrayList) As List(Of AWindow)

            Dim newList As New List(Of AWindow)(originalList.Count)
            Dim win As AWindow

            For Each o In originalList
                win = CType(o, AWindow)
                If win IsNot Nothing Then
                    newList.Add(win)
                    win = Nothing
                End If
            Next

            Return newList

        End Function

        ''' <summary>
        ''' Initialize the CompSegment with all of the starting information.
        ''' </summary>
        ''' <param name="oCompSegs">The array of components to calculate.</param>
        ''' <param name="CS">The current settings in use for calculating the comp length.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CalcCompLengths(ByVal oCompSegs() As CompSegment, ByVal CS As CompSettings) As CompSegment()

            Dim oSegs() As CompSegment

            oSegs = InitializeSegments(oCompSegs, CS)

            ' Order matters: OffsetSegments sets StartPoint, EndPoint, RadiusBox and CompLength,
            ' which CalculateOverallSize and CheckForLostSegments read. CheckForLostSegments may
            ' replace oSegs with a recalculated, shorter array.
            If oSegs IsNot Nothing AndAlso oSegs.Length > 0 Then
                GetJointDirections(oSegs)

                OffsetSegments(oSegs, CS)

                CalculateOverallSize(oSegs)

                PopulateEndWorkInfo(oSegs)

                CheckForLostSegments(oSegs, CS)
            End If

            Return oSegs
        End Function

#Region "Helper Methods"

        ''' <summary>
        ''' Initialize the CompSegment with all of the starting information.
        ''' </summary>
        ''' <param name="oCompSegs">The array of components to calculate.</param>
        ''' <param name="CS">The current settings in use for calculating the comp length.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function InitializeSegments(ByVal oCompSegs() As CompSegment, ByVal CS As CompSettings) As CompSegment()

            Dim oLine(1) As LineSegment
            Dim oRad(1) As RadiusSegment
            Dim dblJAngle As Double
            Dim dblCurrLength As Double
            Dim dblPrevLength As Double
            Dim dblComponentLength As Double
            Dim dblCompAngle As Double
            Dim PrevSeg As CompSegment

            'Initialize array used to initialize the oCompoSegs array
            Dim segs(UBound(oCompSegs)) As CompSegment

            ' segs has the same bounds as oCompSegs, so an empty input gives an empty result;
            ' Nothing fails at UBound.
            For i As Integer = 0 To UBound(oCompSegs)
                'set the seg.orientation to equal the component orientation
                segs(i).Orientation = oCompSegs(i).Orientation

                'duplicate everything for the new comp object with a link to the segment in the existing object
                'duplicate the segments for the new structure from the original structre
                If oCompSegs(i).Seg IsNot Nothing Then
                    ' segs only refers to new LineSegment or RadiusSegment copies, so later steps
                    ' do not reach the caller's geometry objects. The caller's element only gets
                    ' its typed field pointed at its own Seg. Any SegmentType other than Linearoid
                    ' is cast to RadiusSegment.
                    If oCompSegs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Then  'we have a line segment
                        With DirectCast(oCompSegs(i).Seg, LineSegment)
                            segs(i).LineSeg = New LineSegment(.StartX, .StartY, .EndX, .EndY)
                            segs(i).Seg = segs(i).LineSeg
                            'since we just created the LineSeg, assign it back to the original object
                            oCompSegs(i).LineSeg = DirectCast(oCompSegs(i).Seg, LineSegment)
                        End With
                    Else    'we have a radius segment
                        With DirectCast(oCompSegs(i).Seg, RadiusSegment)
                            segs(i).RadSeg = New RadiusSegment(.Radius, .CenterX, .CenterY, .StartAngle, .EndAngle)
                            segs(i).Seg = segs(i).RadSeg
                            'since we just created the Radius Segment assign it back to the original object
                            oCompSegs(i).RadSeg = DirectCast(oCompSegs(i).Seg, RadiusSegment)
                        End With
                    End If
                ElseIf oCompSegs(i).LineSeg IsNot Nothing Then
                    segs(i).LineSeg = New LineSegment(oCompSegs(i).LineSeg.StartX, oCompSegs(i).LineSeg.StartY, _
                                                      oCompSegs(i).LineSeg.EndX, oCompSegs(i).LineSeg.EndY)
                    segs(i).Seg = segs(i).LineSeg
                    oCompSegs(i).Seg = oCompSegs(i).LineSeg
                ElseIf oCompSegs(i).RadSeg IsNot Nothing Then
                    segs(i).RadSeg = New RadiusSegment(oCompSegs(i).RadSeg.Radius, oCompSegs(i).RadSeg.CenterX, _
                                                       oCompSegs(i).RadSeg.CenterY, oCompSegs(i).RadSeg.StartAngle, _
                                                       oCompSegs(i).RadSeg.EndAngle)
                    segs(i).Seg = segs(i).RadSeg
                    oCompSegs(i).Seg = oCompSegs(i).RadSeg
                End If

            Next i

            'Now that we have created the segments array we can go through and load all of the
            'painting start angles, painting end angles, joinery start angles, joinery end angles,
            'as well as the outer and inner radiuses for the radius settings
            For i As Integer = 0 To UBound(segs)

                'initialize the poaching cut start and end angle to -1
                segs(i).StartCutAngle = -1
                segs(i).EndCutAngle = -1
                segs(i).RadiusStartCutAngle = -1
                segs(i).RadiusEndCutAngle = -1
                segs(i).LinealEndCutAngle = -1
                segs(i).LinealStartCutAngle = -1

                If segs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Then
                    segs(i).LineSeg = DirectCast(segs(i).Seg, LineSegment)
                Else
                    segs(i).RadSeg = DirectCast(segs(i).Seg, RadiusSegment)
                    ' The offset side follows the arc direction. Example: Radius 20, HeadO 0.5,
                    ' HeadT 1.5: counter clockwise gives OSRadius 22 and ISRadius 20.5; clockwise
                    ' gives 18 and 19.5. EndAngle of exactly 0 takes the clockwise branch.
                    If segs(i).RadSeg.EndAngle > 0 Then
                        'we are going counter clockwise (true angle)
                        segs(i).OSRadius = segs(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                        segs(i).ISRadius = segs(i).RadSeg.Radius + CS.HeadO
                    Else
                        'we are going clockwise (true angle)
                        segs(i).OSRadius = segs(i).RadSeg.Radius - CS.HeadO - CS.HeadT
                        segs(i).ISRadius = segs(i).RadSeg.Radius - CS.HeadO
                    End If
                End If

                'obtain the segment index
                Dim PrevSegIndex As Integer

                ' The outline is closed: segment 0 joins the last one, and a single segment joins
                ' itself.
                If i = 0 Then
                    PrevSegIndex = UBound(segs)
                Else
                    PrevSegIndex = i - 1
                End If

                'setup the previous point to the previous segment
                PrevSeg = segs(PrevSegIndex)

                'get the joinery cut point
                If segs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid And PrevSeg.Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Then
                    oLine(0) = DirectCast(PrevSeg.Seg, LineSegment)
                    oLine(1) = segs(i).LineSeg
                    'get the 3 sides that we have to work with
                    dblPrevLength = Math.Sqrt((oLine(0).StartX - oLine(0).EndX) ^ 2 + (oLine(0).StartY - oLine(0).EndY) ^ 2)
                    dblCurrLength = Math.Sqrt((oLine(1).StartX - oLine(1).EndX) ^ 2 + (oLine(1).StartY - oLine(1).EndY) ^ 2)
                    dblComponentLength = Math.Sqrt((oLine(0).StartX - oLine(1).EndX) ^ 2 + (oLine(0).StartY - oLine(1).EndY) ^ 2)
                    dblJAngle = Math.Acos(((dblPrevLength ^ 2 + dblCurrLength ^ 2 - dblComponentLength ^ 2) / (2 * dblPrevLength * dblCurrLength)))
                    segs(i).JoineryStartAngle = dblJAngle
                    segs(PrevSegIndex).JoineryEndAngle = dblJAngle
                ElseIf segs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Or PrevSeg.Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Then
                    'convert the segment to the proper objects
                    If segs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Archoid Then
                        oRad(0) = DirectCast(segs(i).Seg, RadiusSegment)
                        oLine(0) = DirectCast(PrevSeg.Seg, LineSegment)
                    Else
                        oRad(0) = DirectCast(PrevSeg.Seg, RadiusSegment)
                        oLine(0) = DirectCast(segs(i).Seg, LineSegment)
                    End If
                    'get the 3 sides to work with for the component length
                    dblCurrLength = Math.Sqrt((oLine(0).StartX - oLine(0).EndX) ^ 2 + (oLine(0).StartY - oLine(0).EndY) ^ 2)
                    'Calculate A
                    If segs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Archoid Then
                        dblPrevLength = Math.Sqrt((oRad(0).CenterX - oLine(0).EndX) ^ 2 + (oRad(0).CenterY - oLine(0).EndY) ^ 2)
                        dblComponentLength = Math.Sqrt((oRad(0).CenterX - oLine(0).StartX) ^ 2 + (oRad(0).CenterY - oLine(0).StartY) ^ 2)
                        dblJAngle = Math.Acos(((dblCurrLength ^ 2 + dblPrevLength ^ 2 - dblComponentLength ^ 2) / (2 * dblCurrLength * dblPrevLength)))
                        'have to account for the atan2 angle to get the dang cut point correct since we are using real world
                        dblCompAngle = WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers.GetAngle(oRad(0).CenterX, oRad(0).CenterY, oLine(0).EndX, oLine(0).EndY)
                        If dblCompAngle > PI / 2 Then
                            dblJAngle = (PI / 2) + dblJAngle
                        Else
                            dblJAngle = (PI / 2) - dblJAngle
                        End If
                    Else 'CalcA
                        dblPrevLength = Math.Sqrt((oRad(0).CenterX - oLine(0).StartX) ^ 2 + (oRad(0).CenterY - oLine(0).StartY) ^ 2)
                        dblComponentLength = Math.Sqrt((oRad(0).CenterX - oLine(0).EndX) ^ 2 + (oRad(0).CenterY - oLine(0).EndY) ^ 2)
                        dblJAngle = Math.Acos(((dblCurrLength ^ 2 + dblPrevLength ^ 2 - dblComponentLength ^ 2) / (2 * dblCurrLength * dblPrevLength)))
                        'have to account for the atan2 angle to get the dang cut point correct since we are using real world
                        dblCompAngle = WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers.GetAngle(oRad(0).CenterX, oRad(0).CenterY, oLine(0).StartX, oLine(0).StartY)
                        If dblCompAngle > PI / 2 Then
                            dblJAngle = (PI / 2) - dblJAngle
                        Else
                            dblJAngle = (PI / 2) + dblJAngle
                        End If
                    End If
                    ' The angle is stored on both sides of the joint: start of this segment, end
                    ' of the previous one.
                    segs(i).JoineryStartAngle = dblJAngle
                    segs(PrevSegIndex).JoineryEndAngle = dblJAngle
                End If


            Next i

            Return segs
        End Function

        Private Shared Sub OffsetSegments(ByRef oSegs() As CompSegment, ByVal CS As CompSettings)

            Dim i As Integer = 0
            Dim fConnectionOffsets() As Single
            Dim oConnectionLoc As Point
            Dim oCurrSeg As CompSegment
            Dim dblAngle As Double
            Dim sngLength As Single = 0
            Dim sngCompAngle As Single = 0
            Dim CurrSeg As CompSegment
            Dim sngSweepAngle As Single = 0

            'first check for square inches
            If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
                CS.LeftSideO = CS.SideO
                CS.RightSideO = CS.SideO

                CS.LeftSideT = CS.SideT
                CS.RightSideT = CS.SideT

            End If

            'also for tenon comp
            If (CS.TenonSideO <> 0) AndAlso (CS.TenonLeftSideO = 0) AndAlso (CS.TenonRightSideO = 0) Then
                CS.TenonLeftSideO = CS.TenonSideO
                CS.TenonRightSideO = CS.TenonSideO
            End If


            'Step through the segments to determine if we need to adjust the positioning to fit.
            'NOTE: No adjustment is made when we have a segment that is 100% simple vertical or horizontal crossing the same plane.
            '      If we adjust it then we get a displacement of every piece that is created.
            For i = 0 To UBound(oSegs)
                ' oCurrSeg is the segment being placed. CurrSeg holds a neighbour: first the
                ' previous one (wrapping to the last) for the start joint, then the next one
                ' (wrapping to the first) for the end joint.
                oCurrSeg = oSegs(i)

                If i = 0 Then
                    CurrSeg = oSegs(UBound(oSegs))
                Else
                    CurrSeg = oSegs(i - 1)
                End If

                'First get the connection offsets for the Current Segment
                fConnectionOffsets = GetSettings(oCurrSeg, CurrSeg, CS, False)

                'Create the connection point for the start cut point of the current segment
                'if the seg.seg is a line then this is easy, otherwise it gets a little more complicated
                'we need to know whether or not the intersection point is greater than or less than the 90 degree angle
                'if it is less than the 90 degree angle then we need to add what we are taking off of the outside of the arc
                'otherwise opposite (subtract)
                'Commented the blnGT90 check out since we now want to just use the actual radius object and not the OS or IS one
                'as we adjust.
                oConnectionLoc = GetConnectionLoc(CurrSeg, oCurrSeg, fConnectionOffsets(1), fConnectionOffsets(0))

                ' In the GetConnectionLoc call above, the previous segment comes first, so the
                ' offsets are passed swapped to keep each segment with its own offset. In both
                ' joints index 0 belongs to this segment and index 1 to the neighbour.
                oCurrSeg.EndWorkStartPoint.CurrentSegmentOffsetForCutLength = fConnectionOffsets(0)
                oCurrSeg.EndWorkStartPoint.ConnectedSegmentOffsetForCutLength = fConnectionOffsets(1)

                oCurrSeg.StartPoint = oConnectionLoc

                'Need to set the Radius start angle
                If oCurrSeg.Seg.SegmentType = WeltaRia.SegmentTypes.Archoid = True Then
                    dblAngle = WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers.GetAngle(oCurrSeg.RadSeg.CenterX, oCurrSeg.RadSeg.CenterY, oConnectionLoc.X, oConnectionLoc.Y)

                    'set the Radius Ending Angle to a non -1 value
                    oCurrSeg.RadiusEndAngle = dblAngle
                End If

                'get the next segment to calc for the end structure
                If i = UBound(oSegs) Then
                    CurrSeg = oSegs(0)
                Else
                    CurrSeg = oSegs(i + 1)
                End If

                'Get the offsets for this segment
                fConnectionOffsets = GetSettings(oCurrSeg, CurrSeg, CS, True)

                'Get the Connection point for the End Cut Point of the Current Segment
                oConnectionLoc = GetConnectionLoc(oCurrSeg, CurrSeg, fConnectionOffsets(0), fConnectionOffsets(1))

                oCurrSeg.EndWorkEndPoint.CurrentSegmentOffsetForCutLength = fConnectionOffsets(0)
                oCurrSeg.EndWorkEndPoint.ConnectedSegmentOffsetForCutLength = fConnectionOffsets(1)

                oCurrSeg.EndPoint = oConnectionLoc

                'Calculate the Start and End Angles for the piece if we are dealing with a radius segment
                If oCurrSeg.Seg.SegmentType = WeltaRia.SegmentTypes.Archoid Then
                    dblAngle = WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers.GetAngle(oCurrSeg.RadSeg.CenterX, oCurrSeg.RadSeg.CenterY, oConnectionLoc.X, oConnectionLoc.Y)

                    'set the radius segment start angle
                    oCurrSeg.RadiusStartAngle = dblAngle


                    'determine whether we are going even radians or not
                    'this determines whether we are going clockwise or counter-clockwise
                    'this is from the original drawing (not offset outer radius or inner radius)
                    'the length is now going to be from the start and end points back after we adjust the start and end points on the
                    'OSRadius.  Could have been very interesting for a long time.
                    oCurrSeg.RadiusSweepAngle = GetSweepAngle(oCurrSeg.RadSeg.EndAngle, oCurrSeg.RadiusStartAngle, oCurrSeg.RadiusEndAngle)

                End If

                'if the segment is a line then the component length is easy to calc
                If oCurrSeg.Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid Then
                    ' CompLength projects the offset start-to-end distance onto the original
                    ' line's direction; angles are treated as radians. Example: original angle 0,
                    ' offset points (0,0) and (30,4): length 30.27, angle difference 0.1326, cos
                    ' 0.9912, CompLength 30. Abs keeps a line's CompLength non-negative even when
                    ' the offset points end up reversed.
                    sngCompAngle = Convert.ToSingle(DrawingHelpers.GetAngle(oCurrSeg.LineSeg))
                    sngLength = PkGeometry.Extensions.DistanceTo(oCurrSeg.StartPoint, oCurrSeg.EndPoint)
                    sngSweepAngle = Convert.ToSingle(Abs(DrawingHelpers.GetAngle(oCurrSeg.StartPoint.X, oCurrSeg.StartPoint.Y, oCurrSeg.EndPoint.X, oCurrSeg.EndPoint.Y) - sngCompAngle))
                    oCurrSeg.CompLength = Math.Abs(sngLength * Cos(sngSweepAngle))
                Else
                    dblAngle = oCurrSeg.RadiusSweepAngle

                    ' Arc length is OSRadius times the sweep, e.g. 22 * PI / 2 = 34.56. It is
                    ' negative when the offset sweep runs against the original arc's direction
                    ' (sign of EndAngle), which makes CheckForLostSegments drop it.
                    If (oCurrSeg.RadSeg.EndAngle < 0) And (dblAngle < 0) Or (oCurrSeg.RadSeg.EndAngle >= 0) And (dblAngle >= 0) Then
                        oCurrSeg.CompLength = Math.Abs(oCurrSeg.OSRadius * dblAngle)
                    Else
                        oCurrSeg.CompLength = -Math.Abs(oCurrSeg.OSRadius * dblAngle)
                    End If
                    ' RadiusBox is built from the offset radius and the adjusted angles;
                    ' CalculateOverallSize reads its points for arcs.
                    oCurrSeg.RadiusBox = GetArcWidthHeight(oCurrSeg.RadSeg.CenterX, oCurrSeg.RadSeg.CenterY, oCurrSeg.OSRadius, oCurrSeg.RadiusStartAngle, oCurrSeg.RadiusSweepAngle)
                End If

                'resave the segment to the SEGMENT array at this index location
                oSegs(i) = oCurrSeg

            Next i


            'Adjust the orientation of the vertical only segments that
            'are on the same plane (same x points) and move across y
            'if ends up the line could be moving up or down
            For i = 0 To UBound(oSegs)
                ' This pass runs after the offset loop, so GetSettings above still saw these lines
                ' as bottom; only later steps see left or right. A bottom line whose StartX and
                ' EndX differ by less than ThirtySecondLine is vertical: running up (StartY <
                ' EndY) it becomes left, otherwise right.
                If oSegs(i).Seg.SegmentType = WeltaRia.SegmentTypes.Linearoid = True Then
                    If oSegs(i).Orientation = Orientation.bottom Then   'Vertical
                        If ((oSegs(i).LineSeg.StartX + ThirtySecondLine) > oSegs(i).LineSeg.EndX) And _
                        ((oSegs(i).LineSeg.StartX - ThirtySecondLine) < oSegs(i).LineSeg.EndX) Then 'Check for the situation when horizontal (remember rounding off)
                            If oSegs(i).LineSeg.StartY < oSegs(i).LineSeg.EndY Then
                                oSegs(i).Orientation = Orientation.left ' Set to left if it is a vertical line
                            Else
                                oSegs(i).Orientation = Orientation.right            'Set to right if it is a vertical Line
                            End If
                        End If
                    End If
                End If
            Next

        End Sub

        Private Shared Sub CalculateOverallSize(ByRef oSegs() As CompSegment)
            Dim sngCurrEndX, sngCurrEndY, sngCurrStartX, sngCurrStartY As Single
            Dim sngE_X, sngE_Y, sngS_X, sngS_Y As Single

            'get the d and W one time for everybody
            For i As Integer = 0 To UBound(oSegs)
                'determine whether we are looking at an arc or a line segment
                If oSegs(i).OSRadius > 0 Then     'This is an arc
                    sngCurrStartX = oSegs(i).RadiusBox.StartPoint.X
                    sngCurrStartY = oSegs(i).RadiusBox.StartPoint.Y
                    sngCurrEndX = oSegs(i).RadiusBox.EndPoint.X
                    sngCurrEndY = oSegs(i).RadiusBox.EndPoint.Y
                Else
                    sngCurrStartX = oSegs(i).StartPoint.X
                    sngCurrStartY = oSegs(i).StartPoint.Y
                    sngCurrEndX = oSegs(i).EndPoint.X
                    sngCurrEndY = oSegs(i).EndPoint.Y
                End If

                ' The first segment seeds the box; S_X and S_Y then track the minimum, E_X and E_Y
                ' the maximum of every start and end point.
                If i = 0 Then
                    sngS_X = sngCurrStartX
                    sngS_Y = sngCurrStartY
                    sngE_X = sngCurrEndX
                    sngE_Y = sngCurrEndY
                End If

                If sngS_X > sngCurrStartX Then
                    sngS_X = sngCurrStartX
                End If
                If sngS_X > sngCurrEndX Then
                    sngS_X = sngCurrEndX
                End If

                If sngE_Y < sngCurrStartY Then
                    sngE_Y = sngCurrStartY
                End If
                If sngE_Y < sngCurrEndY Then
                    sngE_Y = sngCurrEndY
                End If

                If sngE_X < sngCurrStartX Then
                    sngE_X = sngCurrStartX
                End If
                If sngE_X < sngCurrEndX Then
                    sngE_X = sngCurrEndX
                End If

                If sngS_Y > sngCurrStartY Then
                    sngS_Y = sngCurrStartY
                End If
                If sngS_Y > sngCurrEndY Then
                    sngS_Y = sngCurrEndY
                End If
            Next

            'set the size variables in the first OutputComp to all be the same
            'set the full size for every piece since we return the array and it will be
            'easy to just get the array and get the size
            If oSegs.Length > 0 Then
                ' Only the first element carries the size. Example: X from 0 to 48 and Y from 0 to
                ' 60 give OAWidth 48 and OAHeight 60. An empty array gets nothing.
                oSegs(0).OAWidth = sngE_X - sngS_X
                oSegs(0).OAHeight = sngE_Y - sngS_Y
            End If
        End Sub

        ''' <summary>
        ''' Keeps only segments whose CompLength is above zero, so zero-length pieces and arcs given
        ''' a negative CompLength are dropped. When some were dropped and at least two remain, the
        ''' survivors go through CalcCompLengths again from their Seg geometry, so the neighbours of
        ''' a dropped piece are joined directly. Each pass has strictly fewer segments, so the
        ''' recursion ends. With one survivor or none, oSegs is left as it was, lost segments
        ''' included.
        ''' </summary>
        Private Shared Sub CheckForLostSegments(ByRef oSegs() As CompSegment, ByVal CS As CompSettings)
            'there is a potential when using inner and outer sets of the same setting values that we can get the
            'length of a component to be 0.  Since there is no live segment there we can loop this check a few times, if
            'needed to get back to the starting segment that is equal to zero.

            'create a counter
            Dim iSegmentsToShow As Integer = 0

            'Create a new structure to hold the segments
            Dim oShowSegs(0) As CompSegment

            'step through the current segments
            For i As Integer = 0 To UBound(oSegs)

                'if the length is greater than 0 then resize the array and keep it
                If oSegs(i).CompLength > 0 Then

                    'resize the Show SEgs by 1
                    ReDim Preserve oShowSegs(iSegmentsToShow)

                    'load the segment to the show segs
                    oShowSegs(iSegmentsToShow) = oSegs(i)

                    'increment the counter
                    iSegmentsToShow += 1
                End If

            Next

            'if we have less segments than what we started with
            If UBound(oSegs) <> UBound(oShowSegs) Then

                'check to see if we still have an array to work with
                If UBound(oShowSegs) > 0 Then
                    'recalculate the segments
                    oSegs = CalcCompLengths(oShowSegs, CS)
                End If

            End If
        End Sub

#End Region

#End Region

#End Region

    End Class

#End Region

End Class
