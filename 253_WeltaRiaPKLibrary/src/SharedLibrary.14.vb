#Region " Imports "

Imports System.IO
Imports WeltaRia.PKLibrary.PkGeometry
Imports ZALDETIA.DataInterfaceCore
Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports Assembly = WeltaRia.PK3_591.Assembly

#End Region

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " Variables "

#End Region

#Region " Functions "

#Region " Public "

#Region " DrawingHelpers "

    Partial Public Class DrawingHelpers
        Inherits VSACommon

        ''' <summary>
        ''' Simple enum to specify which radius to use in functions that find intersecting primes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TraversingRadiusSpecificationTypes
            NotSpecified = 0
            AlphaRadius = 1
            BetaRadius = 2
        End Enum

#Region "Methods for generating offset layers from existing layer"

        ''' <summary>
        ''' Generate a new offset layer from an existing layer.
        ''' </summary>
        ''' <param name="SourceLayer"></param>
        ''' <param name="OffsetAmount"></param>
        ''' <param name="LineTolerance"></param>
        ''' <param name="AngleTolerance"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GenerateUniformOffsettedLayer(ByVal SourceLayer As LayerContainer, ByVal OffsetAmount As Double, ByVal OffsettedLayerName As String,
                                                      ByVal LineTolerance As Double, ByVal AngleTolerance As Double) As LayerContainer
            'create a new layer to add results to
            Dim NewOffsetLayer As New LayerContainer(OffsettedLayerName)

            'simplify the unit's primes layer so all of the lines are only line objects and the arcs are only arc objects
            Dim tmpLayer As LayerContainer = GenerateSimplifiedPrimesLayer(SourceLayer)

            'fetch all the primes from the tmp primes layer
            Dim LayerPrimes() As ADrawItems = SGFunctions.GetPrimes(tmpLayer)

            'sort all of the primes to eliminate any gaps in the overall prime set
            LayerPrimes = SGFunctions.GetSortedPrimes(LayerPrimes, LineTolerance, AngleTolerance, Nothing, Nothing)

            'calculate the offsetted primes for those that can be offsetted
            LayerPrimes = SGFunctions.GetOffsettedPrimes(LayerPrimes, OffsetAmount, LineTolerance, AngleTolerance, Nothing, Nothing)

            ' All offset primes go into this one region, so the new layer holds a single prime.
            Dim oDrawRegion As New DorroTo.RenderControl.Primes.DrawRegion()
            'loop through each of the primes in the layer and add it to the new offset layer
            For Each thePrime As ADrawItems In LayerPrimes
                Dim sPrimeType As String = thePrime.GetType().Name
                ' Matching is on the exact runtime type name, so subtypes and every other prime
                ' type are skipped without error.
                Select Case sPrimeType
                    Case "DrawLine"
                        Dim tmpLine As DrawLine = CType(thePrime, DrawLine)
                        oDrawRegion.AddLine(tmpLine.X1, tmpLine.Y1, tmpLine.X2, tmpLine.Y2)
                    Case "DrawArc"
                        Dim tmpArc As DrawArc = CType(thePrime, DrawArc)
                        ' AddArc is passed EndAngleRaw as its first angle and StartAngleRaw minus
                        ' EndAngleRaw as its second. Both are converted from degrees to radians
                        ' and cast to Single. For example, start 90 and end 0 degrees give 0 and
                        ' about 1.5708.
                        oDrawRegion.AddArc(tmpArc.CenterX, tmpArc.CenterY, tmpArc.Radius, CSng(tmpArc.EndAngleRaw * (Math.PI / 180)), CSng((tmpArc.StartAngleRaw - tmpArc.EndAngleRaw) * (Math.PI / 180)))
                End Select
            Next
            NewOffsetLayer.oPrimes.Add(oDrawRegion)

            'return the newly created offset layer
            Return NewOffsetLayer
        End Function

#End Region

        ''' <summary> Returns the layer containers whose name equals the given string. </summary>
        ''' <param name="layers"></param>
        ''' <param name="layerName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAllLayersByName(ByRef layers As List(Of LayerContainer), ByVal layerName As String) As List(Of LayerContainer)
            ' Count is only the starting capacity. The result may be shorter or empty, but it is
            ' never Nothing.
            Dim LayerList As New List(Of LayerContainer)(layers.Count)

            For Each arrItem As LayerContainer In layers
                ' String equality here follows the project's Option Compare setting.
                If arrItem.sLayerName = layerName Then
                    LayerList.Add(arrItem)
                End If
            Next

            Return LayerList
        End Function

        ''' <summary> Returns the layer containers whose name equals the given string. </summary>
        ''' <param name="layers"></param>
        ''' <param name="layerName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAllLayersByName(ByRef layers As ArrayList, ByVal layerName As String) As List(Of LayerContainer)
            Dim LayerList As New List(Of LayerContainer)(layers.Count)

            ' Every item must be a LayerContainer. Any other type throws InvalidCastException
            ' here.
            For Each obj As LayerContainer In layers
                LayerList.Add(obj)
            Next


            Return GetAllLayersByName(LayerList, layerName)
        End Function

        ''' <summary> 
        ''' Get the closest point to a given standard point on a line 
        ''' point in is 2 and point out is 1 or 3
        ''' </summary>
        ''' <param name="line"></param>
        ''' <param name="pointLocation"> IsPoint1 </param>
        ''' <remarks></remarks>
        Public Overloads Shared Function GetPointByType(ByVal line As DrawLine, ByVal pointLocation As LinePointLocation) As PointD
            ''get the start of the match line
            Select Case pointLocation
                Case LinePointLocation.IsPoint1
                    Return New PointD(line.X1, line.Y1)
                ' Any location other than IsPoint1 returns the second point.
                Case Else
                    Return New PointD(line.X2, line.Y2)
            End Select

        End Function

        ''' <summary> returns p1 or p2 of the line based on the isp1 param </summary>
        ''' <param name="line"></param>
        ''' <param name="pointLocation"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function GetPointByType(ByVal line As DrawRegion.RegionLine, ByVal pointLocation As LinePointLocation) As PointD
            ''get the start of the match line, which would be the other standard point
            Select Case pointLocation
                Case LinePointLocation.IsPoint1
                    Return New PointD(line.X1, line.Y1)
                ' Any location other than IsPoint1 returns the second point.
                Case Else
                    Return New PointD(line.X2, line.Y2)
            End Select

        End Function

        Public Shared Function GetFrameLayer(ByVal unit As AWindow) As LayerContainer
            If unit Is Nothing Then Return Nothing
            If unit.oPC Is Nothing Then Return Nothing

            Dim result As LayerContainer = Nothing
            ' OfType skips entries that are not LayerContainer instead of throwing.
            Dim layers = unit.oPC.oLayers.OfType(Of LayerContainer)()

            ' This is a case-insensitive substring match, so any name containing "frame"
            ' qualifies.
            Dim frameLayers = layers.Where(Function(l) l.sLayerName.IndexOf("frame", StringComparison.InvariantCultureIgnoreCase) > -1)

            ' The "outside" preference applies only with two or more candidates. A single frame
            ' layer is picked by the next step.
            If frameLayers.Count > 1 Then
                result = frameLayers.Where(Function(l) l.sLayerName.IndexOf("outside", StringComparison.InvariantCultureIgnoreCase) > -1).FirstOrDefault
            End If

            If result Is Nothing Then
                'Likely no layers named Frame or Outside Frame, so pick the outermost layer
                result = frameLayers.OrderByDescending(Function(l) CSng(l.Limits.Width + l.Limits.Height)).FirstOrDefault
            End If

            If result Is Nothing Then
                'Frame layer simply does not exist, find the (no vignette) layer that matches the unit dimensions
                result = layers.Where(Function(l) GeneralMath.EqualWithinTolerance(l.Limits.X, unit.StartX, 0.001) AndAlso
                              GeneralMath.EqualWithinTolerance(l.Limits.Y, unit.StartY, 0.001) AndAlso
                              GeneralMath.EqualWithinTolerance(l.Limits.Width, unit.Width, 0.001) AndAlso
                              GeneralMath.EqualWithinTolerance(l.Limits.Height, unit.Height, 0.001)).FirstOrDefault
            End If

            Return result
        End Function

    End Class
#End Region

#Region "CalcComLengthHelpers"

    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ''' <summary>
        ''' Math.Max keeps the fraction in every case, e.g. 1/64 = 0.015625 is above 0.001, so none
        ''' of the lower limits ever applies.
        ''' </summary>
        Private Shared ReadOnly SixtyFourthLine As Single = CSng(Math.Max(0.001, 1 / 64))
        Private Shared ReadOnly FiveThirtySecondsAngle As Single = CSng(Math.Max(0.001, 5 / 32))
        Private Shared ReadOnly ThirtySecondLine As Single = CSng(Math.Max(0.002, 1 / 32))
        Private Shared ReadOnly ThirtySecondAngle As Single = CSng(Math.Max(0.0002, 1 / 32))
        Private Shared ReadOnly EighthLine As Single = CSng(Math.Max(0.008, 1 / 8))
        Private Shared ReadOnly PointCompareTolerance As Double = 0.001

        ''' <summary> Roll or unroll a segment list </summary>
        ''' <param name="SegList"> Segment list to offset </param>
        ''' <param name="OffsetDist"> Distance to roll or unroll by </param>
        ''' <returns>SegmentList</returns>
        ''' <remarks></remarks>
        Public Shared Function OffsetSegments(ByVal SegList As SegmentList, ByVal OffsetDist As Single) As SegmentList
            Dim NewList As New SegmentList

            Dim FirstSeg As ISegment = Nothing
            ' There is one slot per input segment, so ct indexes each segment's own angle. Slots
            ' for radius segments stay 0 and are read only when the previous segment is a line.
            Dim AngleList(SegList.Count - 1) As Double
            Dim oldSeg As ISegment = Nothing
            Dim newSeg As ISegment = Nothing

            Dim blnPositive As Boolean = True
            Dim ct = 0
            For Each Seg As ISegment In SegList
                If Seg.SegmentType = SegmentTypes.Line Then
                    newSeg = OffsetLine(CType(Seg, LineSegment), OffsetDist)
                    'store the angle for the line so we later can check against it
                    AngleList(ct) = DrawingHelpers.GetAngle(CType(newSeg, LineSegment))
                ElseIf Seg.SegmentType = SegmentTypes.Radius Then
                    newSeg = OffsetRadius(CType(Seg, RadiusSegment), OffsetDist)
                End If
                ' Each offset segment is added only after it has been filleted to the following
                ' one, so its end points are final when they are checked.
                If oldSeg IsNot Nothing Then
                    Fillet(oldSeg, newSeg)
                    If oldSeg.SegmentType = SegmentTypes.Line Then
                        'there may be line reversals cause by small radii so check for that case here
                        Dim Line As LineSegment = CType(oldSeg, LineSegment)
                        Dim TestNum As Double
                        ' Fillet can push a short line's ends past each other. Dividing the
                        ' filleted displacement by the sine or cosine of the angle stored before
                        ' filleting gives a signed length. For example, angle 0 and a line now
                        ' running from x 5 to x 3 gives -2, so the line has flipped and is
                        ' dropped. FormatNumber compares the X values as strings rounded to four
                        ' decimals. When they match, the line is vertical and its cosine is near
                        ' zero, so the Y form is used instead.
                        If FormatNumber(Line.EndX, 4) = FormatNumber(Line.StartX, 4) Then
                            TestNum = (Line.EndY - Line.StartY) / Math.Sin(AngleList(ct - 1))
                        Else
                            TestNum = (Line.EndX - Line.StartX) / Math.Cos(AngleList(ct - 1))
                        End If

                        If TestNum > 0 Then
                            NewList.Add(oldSeg)
                        Else
                            blnPositive = False
                        End If
                    Else
                        NewList.Add(oldSeg)
                    End If
                End If

                oldSeg = newSeg
                If FirstSeg Is Nothing Then
                    FirstSeg = oldSeg
                End If
                ct += 1
            Next

            ' Closing the loop: the last segment is filleted to the first. This can move the start
            ' of the first segment after it was already added to NewList.
            Fillet(oldSeg, FirstSeg)

            If Not IsNothing(oldSeg) Then
                If oldSeg.SegmentType = SegmentTypes.Line Then
                    'there may be line reversals cause by small radii so check for that case here
                    Dim Line As LineSegment = CType(oldSeg, LineSegment)
                    Dim TestNum As Double
                    If FormatNumber(Line.EndX, 4) = FormatNumber(Line.StartX, 4) Then
                        TestNum = (Line.EndY - Line.StartY) / Math.Sin(AngleList(ct - 1))
                    Else
                        TestNum = (Line.EndX - Line.StartX) / Math.Cos(AngleList(ct - 1))
                    End If

                    If TestNum > 0 Then
                        NewList.Add(oldSeg)
                    Else
                        blnPositive = False
                    End If
                Else
                    NewList.Add(oldSeg)
                End If
            End If

            If Not IsNothing(FirstSeg) Then
                If FirstSeg.SegmentType = SegmentTypes.Line Then
                    'there may be line reversals cause by small radii so check for that case here
                    Dim Line As LineSegment = CType(FirstSeg, LineSegment)
                    Dim TestNum As Double
                    If FormatNumber(Line.EndX, 4) = FormatNumber(Line.StartX, 4) Then
                        TestNum = (Line.EndY - Line.StartY) / Math.Sin(AngleList(0))
                    Else
                        TestNum = (Line.EndX - Line.StartX) / Math.Cos(AngleList(0))
                    End If

                    ' So the first segment is checked again here and removed from NewList if the
                    ' closing fillet reversed it.
                    If Not (TestNum > 0) Then
                        blnPositive = False
                        NewList.Remove(FirstSeg)
                    End If
                End If
            End If

            ' If any line was dropped as reversed, the survivors are run once more with zero
            ' offset so the neighbours of the dropped line get filleted to each other. The zero
            ' distance keeps that second pass from recursing again.
            If blnPositive = False And OffsetDist <> 0 Then
                NewList = OffsetSegments(NewList, 0)
            End If

            Return NewList
        End Function

        ''' <summary>
        ''' Gets comp segs for a collection of parametric units.  The worst-case compensation width of the
        ''' first window in the collection will determine if the entire group will be run in the same configuration(s).
        ''' </summary>
        ''' <param name="units">A collection of parametric units (usually destined for paradigm clipper)</param>
        ''' <param name="primeMethod">Which method to use for computing outer primes</param>
        ''' <param name="sortClockwise">Whether or not to sort the results clockwise (if false they will be sorted counter-cw)</param>
        ''' <param name="clipScale">A scale for integer machine units.  If not specified, the scale based on the window's backend measurement type will be used.
        ''' To override, try specifying Microns1XScale or FractionalInchesScale, or, try your own value.</param>
        ''' <param name="clipTolerance">A tolerance for merging vertices into a single path entity.  If not specified, 1.415 will be used.</param>
        ''' <returns>An array of comp segs that define the desired comp width.</returns>
        Public Overloads Shared Function GetConfigurationsCompSegs(ByVal units As WindowList, ByVal primeMethod As OuterPrimeMethod,
                                                         Optional ByVal sortClockwise As Boolean = False, Optional ByVal useExistingAdp As Boolean = False,
                                                         Optional ByVal clipScale As UInteger? = Nothing, Optional ByVal clipTolerance As Double? = Nothing) As CompSegment()
            Dim result As CompSegment()

            'Make sure we have a unit
            If units Is Nothing OrElse units.Count < 1 Then Return Nothing

            'The worst-case comp width of the first unit will determine if the entire group will be run in the same configuration(s)
            Select Case primeMethod
                Case OuterPrimeMethod.Clipper
                    Dim data As ClipperScaleData
                    Dim loadConfiguration As Boolean = True
                    Dim unitList As IList(Of AWindow) = units.ToList()
                    Dim wg = unitList.First.GetWindowGroup()
                    ' With no window group the configuration is treated as loading, so the value
                    ' stays True.
                    If wg IsNot Nothing Then loadConfiguration = wg.LoadingConfiguration
                    data = New ClipperScaleData(clipScale.GetValueOrDefault(ParadigmClipper.GetScaleFactor(unitList.First.DataAccess.BackendMeasurementType)),
                                                clipTolerance.GetValueOrDefault(1.415))
                    ' The Clipper path ignores sortClockwise and useExistingAdp. The scale
                    ' defaults from the first unit's backend measurement type. GetScaleFactor runs
                    ' even when clipScale has a value, because GetValueOrDefault receives it as an
                    ' argument.
                    result = GetConfigurationsCompSegs(GetOuterPrimes(unitList, New ParadigmClipper(data)), loadConfiguration)

                Case OuterPrimeMethod.ImprovedAdp
                    result = GetConfigurationsCompSegs(units, sortClockwise, useExistingAdp, True)

                Case Else
                    result = GetConfigurationsCompSegs(units, sortClockwise, useExistingAdp, False)

            End Select

            Return result
        End Function

        ''' <summary>
        ''' Overload to get comp segs for a collection of parametric units.  The outer prime segments in the collection 
        ''' will be oriented unit-by-unit for maximum width compensation.  Doesn't assume linearity between adjacent outer prime groups.
        ''' </summary>
        ''' <param name="units">A collection of parametric units.</param>
        ''' <returns>An array of comp segs that define the maximum width compensation of the units.</returns>
        Public Overloads Shared Function GetConfigurationsCompSegs(ByVal units As WindowList) As CompSegment()
            Return GetConfigurationsCompSegs(units, False, False)
        End Function

        ''' <summary>
        ''' Gets the outer segments of a collection of parametric units.  The worst-case compensation width of the
        ''' first window in the collection will determine if the entire group will be run in the same configuration(s).
        ''' </summary>
        ''' <param name="units">A collection of parametric units (usually destined for paradigm clipper)</param>
        ''' <param name="sortClockwise">Whether or not to sort the results clockwise (if false they will be sorted counter-cw)</param>
        ''' <param name="useAdpIfAvailable">Whether or not to use the adp if it is available</param>
        ''' <returns>An array of comp segs that define the desired comp width.</returns>
        Overloads Public Shared Function GetConfigurationsCompSegs(ByVal units As WindowList, ByVal sortClockwise As Boolean, ByVal useADPIfAvailable As Boolean) As CompSegment()
            Return GetConfigurationsCompSegs(units, sortClockwise, useADPIfAvailable, False)
        End Function

        ''' <summary>
        ''' Gets the outer segments of a collection of parametric units.  
        ''' </summary>
        ''' <param name="units">A collection of parametric units (usually destined for paradigm clipper)</param>
        ''' <param name="sortClockwise">Whether or not to sort the results clockwise (if false they will be sorted counter-cw)</param>
        ''' <param name="useAdpIfAvailable">Whether or not to use the adp if it is available</param>
        ''' <returns></returns>
        Overloads Public Shared Function GetConfigurationsCompSegs(ByVal units As WindowList, ByVal sortClockwise As Boolean, ByVal useAdpIfAvailable As Boolean,
                                                                   ByVal useImprovedAdpLogic As Boolean) As CompSegment()
            Dim loadConfiguration? As Boolean = Nothing
            Dim Primes As ArrayList

            For Each unit As AWindow In units
                If loadConfiguration Is Nothing Then
                    loadConfiguration = True
                    Dim wg = unit.GetWindowGroup()
                    If wg IsNot Nothing Then loadConfiguration = wg.LoadingConfiguration
                End If
                ' A single unit with an unsupported shape switches the whole group back to the
                ' older GetOuterSegments arguments.
                If useImprovedAdpLogic AndAlso AAdvacnedDrawingParametric.GetMeasurementTypesForShape(unit.Shape, False) Is Nothing Then
                    'No support for the specified shape, resort to old methods.
                    useImprovedAdpLogic = False
                End If
            Next

            If useImprovedAdpLogic Then
                Primes = GetOuterSegments(units.ToList)
            Else
                Primes = GetOuterSegments(units, False, sortClockwise, useAdpIfAvailable)
            End If

            PrimeHelper.CombinePrimes(Primes, 0.001, 0.005729578F)
            ' The primes are re-sorted here with a fixed True argument whatever sortClockwise is,
            ' so that flag only reaches GetOuterSegments.
            PrimeHelper.SortPrimesClockWise(Primes, True, 0.001)

            ' loadConfiguration comes from the first unit's window group only, and it is passed on
            ' as assumeLinesAreAdjacent. It stays Nothing only when units is empty, and then it
            ' defaults to True.
            Return GetConfigurationsCompSegs(Primes.OfType(Of ADrawItems).ToList(), If(loadConfiguration, True))
        End Function

        ''' <summary>
        ''' Gets comp segs for a collection of outer primes.
        ''' </summary>
        ''' <param name="outerPrimes">A collection of outer primes.</param>
        ''' <returns>An array of comp segs that define the desired comp width.</returns>
        Overloads Public Shared Function GetConfigurationsCompSegs(ByVal outerPrimes As IList(Of ADrawItems), ByVal assumeLinesAreAdjacent As Boolean) As CompSegment()
            If outerPrimes Is Nothing OrElse outerPrimes.Count < 1 Then Return Nothing

            ' Segments are oriented before they are combined, because the combine step joins the
            ' first line's start to the second line's end.
            Dim CompSegs = InitializeCompSegs(outerPrimes)

            OrientSegments(CompSegs)

            CombineCompSegs(CompSegs, assumeLinesAreAdjacent)

            Dim Settings As New CompSettings
            Dim Result() As CompSegment = Nothing
            ' InitializeCompSegs may return an empty array, in which case Nothing is returned and
            ' CalcCompLengths is not called.
            If UBound(CompSegs) >= 0 Then
                Result = CalcCompLengths(CompSegs, Settings)
            End If

            Return Result
        End Function

        Private Shared Function InitializeCompSegs(ByVal outerPrimes As IList(Of ADrawItems)) As CompSegment()
            Dim CompSegs(outerPrimes.Count - 1) As CompSegment

            For ct = 0 To outerPrimes.Count - 1
                Dim LineSeg As LineSegment
                Dim RadiusSeg As RadiusSegment
                Select Case outerPrimes(ct).PrimeType
                    Case PrimeTypes.DrawLine
                        With CType(outerPrimes(ct), DrawLine)
                            CompSegs(ct).Seg = New LineSegment(.X1, .Y1, .X2, .Y2)
                            ' Ends within 1/64 of the same X count as vertical, and within 1/64 of
                            ' the same Y as horizontal. Slanted lines and all arcs are labelled
                            ' HorizontalRight.
                            If Math.Abs(.X1 - .X2) <= SixtyFourthLine Then
                                'its a vertical wall
                                If .Y1 < .Y2 Then
                                    CompSegs(ct).Orientation = Orientation.VerticalUp
                                Else
                                    CompSegs(ct).Orientation = Orientation.VerticalDown
                                End If
                            ElseIf Math.Abs(.Y1 - .Y2) <= SixtyFourthLine Then
                                If .X1 < .X2 Then
                                    CompSegs(ct).Orientation = Orientation.HorizontalRight
                                Else
                                    CompSegs(ct).Orientation = Orientation.HorizontalLeft
                                End If
                            Else
                                CompSegs(ct).Orientation = Orientation.HorizontalRight
                            End If
                        End With

                    Case PrimeTypes.DrawArc
                        With CType(outerPrimes(ct), DrawArc)
                            Dim Radius As Single = CSng(.Width / 2)
                            ' A negative Group reverses the arc. The start moves to start plus
                            ' sweep and the sweep is negated, so the same arc is traced backwards.
                            ' For example, start 0 degrees with EndAngleR 1.5708 gives start
                            ' 1.5708 radians and sweep -1.5708. StartAngleRaw is converted from
                            ' degrees, while EndAngleR is added to radians as it stands.
                            If .Group < 0 Then
                                RadiusSeg = New RadiusSegment(Radius, .CenterX, .CenterY, CSng(.StartAngleRaw * Math.PI / 180 + .EndAngleR), CSng(-.EndAngleR))
                            Else
                                RadiusSeg = New RadiusSegment(Radius, .CenterX, .CenterY, CSng(.StartAngleRaw * Math.PI / 180), CSng(.EndAngleR))
                            End If
                            ' If the preceding segment ends within 1/8 of this arc's end point,
                            ' the arc is reversed again so that it starts near where the previous
                            ' segment ends.
                            If ct > 0 AndAlso CompSegs(ct - 1).Seg.GetType.Equals(GetType(LineSegment)) Then
                                LineSeg = CType(CompSegs(ct - 1).Seg, LineSegment)
                                If Geometry.Distance(LineSeg.GetEndPoint, RadiusSeg.GetEndPoint) < EighthLine Then
                                    RadiusSeg = New RadiusSegment(Radius, .CenterX, .CenterY, CSng(RadiusSeg.StartAngle + RadiusSeg.EndAngle), CSng(-RadiusSeg.EndAngle))
                                End If
                            ElseIf ct > 0 AndAlso CompSegs(ct - 1).Seg.GetType.Equals(GetType(RadiusSegment)) Then
                                Dim rseg As RadiusSegment = CType(CompSegs(ct - 1).Seg, RadiusSegment)
                                If Geometry.Distance(rseg.GetEndPoint, RadiusSeg.GetEndPoint) < EighthLine Then
                                    RadiusSeg = New RadiusSegment(Radius, .CenterX, .CenterY, CSng(RadiusSeg.StartAngle + RadiusSeg.EndAngle), CSng(-RadiusSeg.EndAngle))
                                End If
                            End If
                            CompSegs(ct).Seg = RadiusSeg
                            CompSegs(ct).Orientation = Orientation.HorizontalRight
                        End With

                    ' Any other prime type cuts the array off at this index and drops every later
                    ' prime. At index 0 the array becomes empty, which the caller's UBound check
                    ' turns into Nothing.
                    Case Else
                        ReDim Preserve CompSegs(ct - 1)
                        Exit For
                End Select
            Next

            Return CompSegs
        End Function

        Private Shared Sub OrientSegments(ByRef compSegs() As CompSegment)
            Dim CurrentStart As New PointF
            Dim PreviousEnd As New PointF
            Dim PreviousIndex As Integer
            Dim PreviousMatch(UBound(compSegs)) As Boolean
            Dim MatchStart As New PointF
            Dim MatchEnd As New PointF
            For ct = 0 To UBound(compSegs)
                If ct = 0 Then
                    ' The list is treated as closed, so the first segment is compared with the
                    ' last one.
                    PreviousIndex = UBound(compSegs)
                Else
                    PreviousIndex = ct - 1
                End If
                If compSegs(PreviousIndex).Seg.SegmentType = SegmentTypes.Line Then
                    PreviousEnd = compSegs(PreviousIndex).Seg.GetEndPoint
                Else
                    ' Arcs get the (-1, -1) marker so the end test below is skipped. Any junction
                    ' that touches an arc therefore counts as matching.
                    PreviousEnd = New PointF(-1, -1)
                End If
                If compSegs(ct).Seg.SegmentType = SegmentTypes.Line Then
                    CurrentStart = compSegs(ct).Seg.GetStartPoint
                Else
                    CurrentStart = New PointF(-1, -1)
                End If
                PreviousMatch(ct) = True
                If PreviousEnd.X <> -1 AndAlso PreviousEnd.Y <> -1 AndAlso CurrentStart.X <> -1 AndAlso CurrentStart.Y <> -1 Then
                    ' Ends within 1/64 on both axes count as joined.
                    If Math.Abs(CurrentStart.X - PreviousEnd.X) < SixtyFourthLine AndAlso Math.Abs(CurrentStart.Y - PreviousEnd.Y) < SixtyFourthLine Then
                        Continue For
                    End If
                    PreviousMatch(ct) = False
                End If
            Next

            'if two segments meet end to end then flipover the earlier segment
            For ct = 0 To UBound(PreviousMatch)
                If ct = UBound(PreviousMatch) Then
                    PreviousIndex = 0
                Else
                    PreviousIndex = ct + 1
                End If
                ' A line that meets neither its predecessor nor its successor is reversed. All
                ' flags are computed before any flip, so a flip here does not change the flags
                ' tested for later segments.
                If PreviousMatch(ct) = False And PreviousMatch(PreviousIndex) = False Then
                    If compSegs(ct).Seg.SegmentType = SegmentTypes.Line Then
                        MatchStart = compSegs(ct).Seg.GetStartPoint
                        MatchEnd = compSegs(ct).Seg.GetEndPoint
                        compSegs(ct).Seg = New LineSegment(MatchEnd.X, MatchEnd.Y, MatchStart.X, MatchStart.Y)
                    End If
                End If
            Next

        End Sub

        Private Shared Sub CombineCompSegs(ByRef compSegs() As CompSegment, ByVal assumeLinesAreAdjacent As Boolean)
            ' Nothing or a single segment is left as it is. Past this check, node.Next exists on
            ' the first pass of the loop.
            If compSegs Is Nothing OrElse compSegs.Length < 2 Then Return

            Dim linkedList As New LinkedList(Of CompSegment)(compSegs)
            Dim node As LinkedListNode(Of CompSegment) = linkedList.First

            Do
                If node.Value.Seg.SegmentType = SegmentTypes.Line AndAlso node.Next.Value.Seg.SegmentType = SegmentTypes.Line Then
                    Dim line1 As LineSegment = CType(node.Value.Seg, LineSegment)
                    Dim line2 As LineSegment = CType(node.Next.Value.Seg, LineSegment)
                    Dim AngleDiff As Double = Math.Abs(DrawingHelpers.GetAngle(line1) - DrawingHelpers.GetAngle(line2))
                    ' Lines are treated as parallel or antiparallel when their angles differ by
                    ' less than 1/32 radian, about 1.8 degrees, or by that much from pi.
                    If AngleDiff < ThirtySecondAngle OrElse Math.Abs(AngleDiff - Math.PI) < ThirtySecondAngle Then
                        Dim areAdjacent As Boolean = False
                        If assumeLinesAreAdjacent Then
                            areAdjacent = True
                        Else
                            'Make sure the two lines that share the same general angle are actually end to end.

                            'Since our prime filtering assures no prime intersection, if the end point
                            'of one line is end to end with either end point of the neighboring line, we have a match.
                            Dim p1start As PointD = line1.GetStartPoint().ToPointD()
                            Dim p1end As PointD = line1.GetEndPoint().ToPointD()
                            Dim p2start As PointD = line2.GetStartPoint().ToPointD()
                            Dim p2end As PointD = line2.GetEndPoint().ToPointD()
                            areAdjacent = (p1start.DistanceTo(p2start) <= PointCompareTolerance OrElse p1start.DistanceTo(p2end) <= PointCompareTolerance) OrElse
                                (p1end.DistanceTo(p2start) <= PointCompareTolerance OrElse p1end.DistanceTo(p2end) <= PointCompareTolerance)
                        End If
                        If areAdjacent Then
                            ' The element is changed through a local and written back to
                            ' node.Value, which works whether CompSegment is a structure or a
                            ' class.
                            Dim comp = node.Value
                            ' The merged line runs from the first line's start to the second
                            ' line's end and replaces both. The loop stops at the last node, so
                            ' the last and first segments are never merged with each other.
                            comp.Seg = New LineSegment(line1.StartX, line1.StartY, line2.EndX, line2.EndY)
                            node.Value = comp
                            linkedList.Remove(node.Next)
                        End If
                    End If
                End If

                node = node.Next
            Loop While Not node Is Nothing AndAlso Not node.Next Is Nothing

            ' The ByRef array is replaced, so callers see the shorter list.
            compSegs = linkedList.ToArray()
        End Sub

    End Class

#End Region

#End Region

#Region " Private "

#End Region

#End Region

End Class
