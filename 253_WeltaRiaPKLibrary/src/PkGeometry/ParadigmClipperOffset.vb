' Offsets a closed shape of line and arc edges, giving each edge its own distance, and stores the
' new outline in Result. AddShape checks the shape and wraps each edge with its scaled offset in
' an OffsetNode. Execute then turns the nodes counterclockwise, drops arcs that cannot be offset,
' and starts the list at the left-bottom point. Uniform offsets on line-only shapes go through
' ClipperLib.ClipperOffset. Any other shape gets a join point between each pair of neighbouring
' offset edges in DoOffset, and BuildResult links those points into edges. Errors build up in
' Errors, and Clipper is shared state that Clear and BuildResult reset.
Namespace PkGeometry
Public Class ParadigmClipperOffset

#Region "Private Structures"

  ''' <summary>
  ''' Records which side of an arc centre and a reference line a point lies on, as signs (-1, 0, 1)
  ''' of a dot and a cross product. A default instance has both signs 0, and IsEmpty uses that to
  ''' mean "nothing selected".
  ''' </summary>
  Private Structure IntersectionInfo

    Private _intersect As ClipperLib.IntPoint
    Private _signCross As Short
    Private _signDot As Short
    Private _signDotWasZero As Boolean
    Private _signCrossWasZero As Boolean

    Public ReadOnly Property Intersection As ClipperLib.IntPoint
      Get
        Return _intersect
      End Get
    End Property

    Public ReadOnly Property SignOfCross As Short
      Get
        Return _signCross
      End Get
    End Property

    Public ReadOnly Property SignOfDot As Short
      Get
        Return _signDot
      End Get
    End Property

    ''' <summary>
    ''' A constructed instance can only have both signs 0 when the point equals the centre, because
    ''' each zero sign is recomputed against the perpendicular vector.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
      Get
        Return (_signCross = 0 AndAlso _signDot = 0)
      End Get
    End Property

    Public Sub New(ByVal intersection As ClipperLib.IntPoint, ByVal centerPoint As ClipperLib.IntPoint, ByVal referenceLine As LineEdge)
      Me.New
      _intersect = intersection
      ' The vector from the arc centre to the point is what gets compared with the reference line.
      Dim vectorIP As ClipperLib.IntPoint = intersection - centerPoint
      _signDot = ClipperLib.IntPoint.SignOfDotProduct(vectorIP, referenceLine.Vector)
      _signDotWasZero = (_signDot = 0)
      ' If the point is square to the reference line, the dot sign is taken against the line's
      ' normal instead. The flag keeps track of this so FixDirection can adjust only these
      ' substituted signs.
      If _signDotWasZero Then _signDot = ClipperLib.IntPoint.SignOfDotProduct(vectorIP, referenceLine.NormalVector)
      _signCross = ClipperLib.IntPoint.SignOfCross(vectorIP, referenceLine.Vector)
      _signCrossWasZero = (_signCross = 0)
      If _signCrossWasZero Then _signCross = ClipperLib.IntPoint.SignOfCross(vectorIP, referenceLine.NormalVector)
    End Sub

    ''' <summary>
    ''' Flips a substituted sign once for a clockwise arc and once more when the line is the current
    ''' edge. If both are true the two flips cancel, so the sign is left as it was.
    ''' </summary>
    Public Sub FixDirection(ByVal clockwiseArc As Boolean, ByVal lineIsCurrent As Boolean)
      If _signDotWasZero Then
        If clockwiseArc Then _signDot = -_signDot
        If lineIsCurrent Then _signDot = -_signDot
      End If
      If _signCrossWasZero Then
        If clockwiseArc Then _signCross = -_signCross
        If lineIsCurrent Then _signCross = -_signCross
      End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function ToString() As String
      Return String.Format("{0} Cross:{1} Dot:{2}", Intersection, SignOfCross, SignOfDot)
    End Function

  End Structure

#End Region

#Region "Private Types"

  ''' <summary>
  ''' Wraps one source edge and its offset distance, and builds the offset line or offset arc on
  ''' demand. Intersect holds the point where the offset of the previous edge joins this edge's
  ''' offset. That point is this node's start in the result.
  ''' </summary>
  Private Class OffsetNode

    Private _edge As AEdge
    Private _line As LineEdge
    Private _arc As ArcEdge
    Private _offsetValue As Double
    Private _intersect As ClipperLib.IntPoint?
    Private _offsetArc As ArcEdge
    Private _offsetLine As LineEdge
    Private _vector As ClipperLib.IntPoint?

    Friend Property Edge As AEdge
      Get
        Return _edge
      End Get
      Private Set(ByVal value As AEdge)
        _edge = value
      End Set
    End Property

    Private Property Line As LineEdge
      Get
        Return _line
      End Get
      Set(ByVal value As LineEdge)
        _line = value
      End Set
    End Property

    Friend ReadOnly Property Arc As ArcEdge
      Get
        Return _arc
      End Get
    End Property

    Public Property OffsetValue As Double
      Get
        Return _offsetValue
      End Get
      Private Set(ByVal value As Double)
        _offsetValue = value
      End Set
    End Property

    Public Property Intersect As ClipperLib.IntPoint?
      Get
        Return _intersect
      End Get
      Friend Set(ByVal value As ClipperLib.IntPoint?)
        _intersect = value
      End Set
    End Property

    Public ReadOnly Property OffsetArc As ArcEdge
      Get
        If Not IsArc Then Return Nothing
        ' The offset arc is cached. ValidForOffset may have already filled the cache with a
        ' negated offset for clockwise arcs, and if so this property returns that version.
        If _offsetArc Is Nothing Then GenerateOffsetArc()
        Return _offsetArc
      End Get
    End Property

    ''' <summary>
    ''' An arc node has no offset line, so this returns Nothing for arcs. A line node is shifted at
    ''' both ends by the same integer displacement built from UnitNormal and OffsetValue, and the
    ''' result is cached until Reverse.
    ''' </summary>
    Public ReadOnly Property OffsetLine As LineEdge
      Get
        If _offsetLine Is Nothing AndAlso Not IsArc Then
          Dim IP As ClipperLib.IntPoint = UnitNormal.ToPointInt(OffsetValue)
          _offsetLine = EdgeFactory.BuildEdge(StartPoint + IP, EndPoint + IP, Edge)
        End If
        Return _offsetLine
      End Get
    End Property

    Public ReadOnly Property IsArc As Boolean
      Get
        Return _arc IsNot Nothing
      End Get
    End Property

    Public ReadOnly Property IsFullCircleArc As Boolean
      Get
        Return IsArc AndAlso Arc.IsFullCircle
      End Get
    End Property

    Public ReadOnly Property StartPoint As ClipperLib.IntPoint
      Get
        Return Edge.StartPoint
      End Get
    End Property

    Public ReadOnly Property EndPoint As ClipperLib.IntPoint
      Get
        Return Edge.EndPoint
      End Get
    End Property

    Public ReadOnly Property SourceVector As ClipperLib.IntPoint
      Get
        If Not _vector.HasValue Then
          ' A full circle has no chord, so its direction vector is zero. Any other node uses the
          ' Dx, Dy of its line, which for an arc is the chord from its start point to its end
          ' point.
          _vector = If(IsFullCircleArc, New ClipperLib.IntPoint, New ClipperLib.IntPoint(Line.Dx, Line.Dy))
        End If
        Return _vector
      End Get
    End Property

    Public ReadOnly Property UnitNormal As PointD
      Get
        If IsFullCircleArc Then Return Nothing
        Return Line.UnitNormal
      End Get
    End Property

    Private Sub New()
      MyBase.New()
      _intersect = Nothing
    End Sub

    ''' <summary>
    ''' A line edge is used directly as Line. A partial arc gets a chord line between its endpoints
    ''' for direction and normal. A full circle has no Line at all.
    ''' </summary>
    Public Sub New(ByVal edge As AEdge, ByVal offsetValue As Double)
      Me.New()
      _offsetValue = offsetValue
      _edge = edge
      _arc = TryCast(edge, ArcEdge)
      If IsArc Then
        If Not IsFullCircleArc Then _line = EdgeFactory.BuildEdge(_edge.StartPoint, _edge.EndPoint, _edge)
      Else
        _line = DirectCast(_edge, LineEdge)
      End If

    End Sub

    ''' <summary>
    ''' Reverses the arc and the chord or line in place, then clears every cached derived value so
    ''' it is rebuilt for the new direction.
    ''' </summary>
    Friend Sub Reverse()
      If IsArc Then Arc.Reverse()
      If Line IsNot Nothing Then Line.Reverse()
      _vector = Nothing
      _offsetArc = Nothing
      _offsetLine = Nothing
    End Sub

    ''' <summary>
    ''' Rejects an arc whose offset radius falls below the edge's AxisTolerance. It also rejects one
    ''' whose offset start angle differs from the original by more than a quarter turn, which means
    ''' the offset passed through the centre. IEEERemainder wraps the difference into -π..π. For
    ''' example, start angles 0 and π give a difference of π, and π is greater than π/2, so the arc
    ''' is rejected.
    ''' </summary>
    Friend Function ValidForOffset() As Boolean
      If IsArc Then
        GenerateOffsetArcInvertCW()
        If _offsetArc.Radius < Edge.AxisTolerance Then Return False
        Dim StartAngle As Angle = _arc.StartAngle
        If Math.Abs(Math.IEEERemainder(StartAngle.Radians - _offsetArc.StartAngle.Radians, 2 * Math.PI)) > Math.PI / 2 Then Return False
      End If
      Return True
    End Function

    Private Sub GenerateOffsetArc()
      Dim SP As ClipperLib.IntPoint = Extensions.GetPoint(Arc.StartPoint, OffsetValue, Arc.StartAngle.Radians)
      Dim EP As ClipperLib.IntPoint = If(IsFullCircleArc, SP, Extensions.GetPoint(Arc.EndPoint, OffsetValue, Arc.EndAngle.Radians))
      _offsetArc = EdgeFactory.BuildEdge(Arc.CenterPoint, SP, EP, Arc.IsClockwise, Edge)
    End Sub

    ''' <summary>
    ''' For a clockwise partial arc the sign of the offset is inverted and the cache is rebuilt. The
    ''' same distance therefore moves the arc to the same side as it does for a counterclockwise
    ''' arc. The result stays in _offsetArc and is what OffsetArc returns afterwards.
    ''' </summary>
    Private Sub GenerateOffsetArcInvertCW()
      Dim ioVal As Double = OffsetValue
      If Arc.IsClockwise AndAlso Not IsFullCircleArc Then
        ioVal = -ioVal
        _offsetArc = Nothing
      End If
      If _offsetArc Is Nothing Then
        Dim SP As ClipperLib.IntPoint = Extensions.GetPoint(Arc.StartPoint, ioVal, Arc.StartAngle.Radians)
        Dim EP As ClipperLib.IntPoint = If(IsFullCircleArc, SP, Extensions.GetPoint(Arc.EndPoint, ioVal, Arc.EndAngle.Radians))
        _offsetArc = EdgeFactory.BuildEdge(Arc.CenterPoint, SP, EP, Arc.IsClockwise, Edge)
      End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function ToString() As String
      Dim Rtrn As String = String.Format("Start: {0} Vector: {1}", StartPoint, SourceVector)
      If IsArc Then Rtrn = String.Format("{0} CP: {1} {2}", Rtrn, Arc.CenterPoint, IIf(Arc.IsClockwise, "CW", "CCW"))
      Return String.Format("{0} Intersect: {1}", Rtrn, Intersect)
    End Function

  End Class

#End Region

  ''' <summary>
  ''' Ordered edge nodes of the current shape. DoOffset may insert bridge nodes into this list and
  ''' ValidateArcs may remove arcs from it.
  ''' </summary>
  Private _nodes As List(Of OffsetNode)
  Private Const NearZeroTolerance As Double = 0.001 '(1/1000th of a point)
  Private Const MinimumValidOffset As Double = 1 ' 1 point
  Private _clipper As ParadigmClipper 'Cast interface to object for ScaleFactor property
  Private _errors As List(Of ParadigmClipperError)
  Private _result As IEnumerable(Of AEdge)
  Private _restictArc As Boolean

  Public Property Clipper As ParadigmClipper
    Get
      Return _clipper
    End Get
    Private Set(ByVal value As ParadigmClipper)
      _clipper = value
    End Set
  End Property

  Public Property Errors As List(Of ParadigmClipperError)
    Get
      Return _errors
    End Get
    Private Set(ByVal value As List(Of ParadigmClipperError))
      _errors = value
    End Set
  End Property

  ''' <summary>
  ''' Returns NaN when no shape has been added. Execute compares it with MinOffset to spot a uniform
  ''' offset.
  ''' </summary>
  Public ReadOnly Property MaxOffset As Double
    Get
      If _nodes Is Nothing OrElse _nodes.Count < 1 Then Return Double.NaN
      Return _nodes.Max(Function(x) x.OffsetValue)
    End Get
  End Property

  Public ReadOnly Property MinOffset As Double
    Get
      If _nodes Is Nothing OrElse _nodes.Count < 1 Then Return Double.NaN
      Return _nodes.Min(Function(x) x.OffsetValue)
    End Get
  End Property

  Public Property Result As IEnumerable(Of AEdge)
    Get
      Return _result
    End Get
    Private Set(ByVal value As IEnumerable(Of AEdge))
      _result = value
    End Set
  End Property

  ''' <summary>
  ''' When set, a line-arc join whose offset point lands on the far side of the line is replaced by
  ''' a bridge edge, as done in IntersectLineArc.
  ''' </summary>
  Public Property RestrictArc As Boolean
    Get
      Return _restictArc
    End Get
    Set(ByVal value As Boolean)
      _restictArc = value
    End Set
  End Property

  ''' <summary>
  ''' Uses the given scale as a ParadigmClipper if it already is one, and otherwise wraps it. Clear
  ''' must run after this because it resets the clipper.
  ''' </summary>
  Public Sub New(ByVal clpr As IClipperScale)
    MyBase.New()
    _clipper = TryCast(clpr, ParadigmClipper)
    If _clipper Is Nothing Then _clipper = New ParadigmClipper(clpr)
    Clear()
  End Sub

  ''' <summary>
  ''' Applies the same offset to every edge by building one value per edge.
  ''' </summary>
  Public Function AddShape(ByVal shape As IEnumerable(Of AEdge), ByVal offsetValue As Double, Optional ByVal scaleOffsets As Boolean = True) As Boolean
    Return AddShape(shape, shape.Select(Function(e) offsetValue), scaleOffsets)
  End Function

  ''' <summary>
  ''' Returns True only when no errors were recorded. Nodes may still be stored when some offset
  ''' checks fail, but Execute refuses to run while Errors is not empty.
  ''' </summary>
  Public Function AddShape(ByVal shape As IEnumerable(Of AEdge), ByVal edgeOffsets As IEnumerable(Of Double), Optional ByVal scaleOffsets As Boolean = True) As Boolean

    ' Each call replaces any earlier shape, result and errors.
    Clear()
    If shape.Count <> edgeOffsets.Count Then
      Errors.Add(ParadigmClipperError.OffsetNotFoundForEdge)
      Return False
    End If
    Errors.AddRange(ParadigmClipper.Validate(shape))
    If Errors.Count > 0 Then Return False
    If Not Clipper.ShapeIsSimple(shape, ClipperLib.PolyFillType.pftEvenOdd) Then
      Errors.Add(ParadigmClipperError.SimpleShapeExpected)
      Return False
    End If
    ' Offsets are given in points and converted into the clipper's integer units here.
    If scaleOffsets Then edgeOffsets = edgeOffsets.Select(Function(x) x * Clipper.ScaleFactor)
    ' Values within ±0.001 become exactly 0, so rounding noise is not treated as a tiny offset.
    edgeOffsets = edgeOffsets.Select(Function(x) CDbl(IIf(x > -NearZeroTolerance AndAlso x < NearZeroTolerance, 0, x)))
    If edgeOffsets.Max(Function(x) x > 0) AndAlso edgeOffsets.Min(Function(x) x < 0) Then Errors.Add(ParadigmClipperError.OffsetPositiveNegative)
    ' After scaling, any nonzero offset smaller than 1 in size is rejected. For example, 0.5 is
    ' rejected while 0 and 1 are accepted.
    If edgeOffsets.Any(Function(x) x <> 0 AndAlso x > -MinimumValidOffset AndAlso x < MinimumValidOffset) Then Errors.Add(ParadigmClipperError.OffsetMinValue)
    For X As Integer = 0 To shape.Count - 1
      _nodes.Add(New OffsetNode(shape(X), edgeOffsets(X)))
    Next
    ' A shape may not mix inward and outward offsets. For example, offsets {2, 0, -3} record
    ' OffsetPositiveNegative.
    If _nodes.Min(Function(n) n.OffsetValue) < 0 AndAlso _nodes.Max(Function(n) n.OffsetValue) > 0 Then Errors.Add(ParadigmClipperError.OffsetPositiveNegative)
    Return OperationSuccessful()

  End Function

  ''' <summary>
  ''' Resets errors, result and nodes, and also clears the shared clipper that BuildResult uses.
  ''' </summary>
  Public Sub Clear()
    _errors = New List(Of ParadigmClipperError)
    _result = Nothing
    _clipper.Clear()
    _nodes = New List(Of OffsetNode)
  End Sub

  Public Function Execute() As Boolean
    If Errors.Count > 0 Then Return False 'Don't proceed to calculation.
    ' Must run first, because everything after it depends on counterclockwise order, on having
    ' only arcs valid for offset, and on the left-bottom start.
    FixOrientationForOffset()
    If _nodes.Count < 2 Then
      ' A single full circle needs no joins, so its offset arc is the whole result.
      If _nodes.Count = 1 AndAlso _nodes(0).IsFullCircleArc Then
        _result = New List(Of AEdge)({_nodes(0).OffsetArc})
      Else
        Errors.Add(ParadigmClipperError.InvalidEdgeCollection)
      End If
    Else
      ' Two line edges cannot enclose an area, but two edges with at least one arc can.
      If _nodes.Count < 3 AndAlso Not _nodes.Any(Function(n) n.IsArc) Then Errors.Add(ParadigmClipperError.InvalidEdgeCollection)
      If Not OperationSuccessful() Then Return False ' Errors were encountered during validation.
      ' Only all-line shapes with one shared offset take the ClipperOffset path. Any arc or
      ' varying offset needs explicit joins.
      If MaxOffset = MinOffset AndAlso _nodes.All(Function(n) Not n.IsArc) Then
        If Not DoOffsetSimple() Then Return False
      Else
        If Not DoOffset() OrElse Not BuildResult() Then Return False
      End If
    End If
    ' An empty result counts as a failure even if no step recorded an error.
    If _result Is Nothing OrElse _result.Count < 1 Then Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
    ' The result is handed back clockwise from the bottom left, whatever order was used
    ' internally.
    If OperationSuccessful() Then EdgeFactory.OrientEdges(_result, ShapeEdgeOrientation.ClockwiseBottomLeft)
    Return Errors.Count = 0
  End Function

  ''' <summary>
  ''' Builds each output edge from a node's join point to the next node's join point. If the outline
  ''' crosses itself, it is cleaned up through a clipper union.
  ''' </summary>
  Private Function BuildResult() As Boolean

    If _nodes.Count = 0 Then
      Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
      Return False
    End If
    Dim RegularLines As New List(Of AEdge)(_nodes.Count)
    Dim Nodes As New LinkedList(Of OffsetNode)(_nodes)
    Dim oCurrentNode As LinkedListNode(Of OffsetNode) = Nodes.First
    Dim ioFullCircle As New List(Of AEdge)(_nodes.Count)
    Dim ioIsProtrusion As Boolean
    Dim ioArcEdge As ArcEdge

    Do
      ' The node's offset edge has shrunk to nothing when its join point and the next one coincide
      ' within the clipper's tolerance.
      ioIsProtrusion = (oCurrentNode.Value.Intersect.Value.CloseTo(oCurrentNode.NextWrap.Value.Intersect.Value, Clipper))
      If oCurrentNode.Value.IsArc Then
        ' An arc keeps its original centre and the direction of its offset arc. A collapsed arc
        ' runs from a point back to the same point and is kept aside as a possible full circle.
        ioArcEdge = EdgeFactory.BuildEdge(oCurrentNode.Value.Arc.CenterPoint, oCurrentNode.Value.Intersect.Value, oCurrentNode.NextWrap.Value.Intersect.Value, oCurrentNode.Value.OffsetArc.IsClockwise, Clipper)
        If ioIsProtrusion Then ioFullCircle.Add(ioArcEdge) Else RegularLines.Add(ioArcEdge)
      ElseIf Not ioIsProtrusion Then
        ' Collapsed lines are dropped from the outline.
        RegularLines.Add(EdgeFactory.BuildEdge(oCurrentNode.Value.Intersect.Value, oCurrentNode.NextWrap.Value.Intersect.Value, Clipper))
      End If
      oCurrentNode = oCurrentNode.Next
    Loop While oCurrentNode IsNot Nothing
    ' If every edge collapsed, the outline is valid only when exactly one arc is left to form a
    ' circle.
    If RegularLines.Count = 0 Then
      If ioFullCircle.Count = 1 Then
        Result = ioFullCircle
        Return True
      End If
      Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
      Return False
    ElseIf Clipper.ShapeIsSimple(RegularLines, ClipperLib.PolyFillType.pftEvenOdd) Then
      ' The nodes were turned counterclockwise, so a simple outline that comes out clockwise
      ' records an error and Result is not set.
      If ParadigmClipper.IsClockwise(RegularLines.ToPolyPath) Then
        Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
        Return True
      End If
      Result = RegularLines
    Else
      Dim oLinesViaClipper As IEnumerable(Of IEnumerable(Of AEdge))
      Clipper.Clear()
      Clipper.AddPath(RegularLines, ClipperLib.PolyType.ptSubject)
      Dim oBounds As ClipperLib.IntRect = ClipperLib.ClipperBase.GetBounds({RegularLines.ToPolyPath})
      ' A rectangle lying 10 units outside every side of the outline's bounds is added as a second
      ' subject path for the union.
      Dim oListOfLines As New List(Of AEdge)(4) From {EdgeFactory.BuildEdge(New ClipperLib.IntPoint(oBounds.left - 10, oBounds.bottom + 10), New ClipperLib.IntPoint(oBounds.right + 10, oBounds.bottom + 10), Clipper)}
      oListOfLines.AppendLine(New ClipperLib.IntPoint(oBounds.right + 10, oBounds.top - 10)) _
                  .AppendLine(New ClipperLib.IntPoint(oBounds.left - 10, oBounds.top - 10)) _
                  .Close()
      Clipper.AddPath(oListOfLines, ClipperLib.PolyType.ptSubject)
      ' ReverseSolution is changed only for this union, and Finally restores the caller's setting
      ' even if Execute throws.
      Dim NegativeOffsetSetting As Boolean = Clipper.ReverseSolution
      Try
        Clipper.ReverseSolution = True
        oLinesViaClipper = Clipper.Execute(ClipperLib.ClipType.ctUnion, ClipperLib.PolyFillType.pftNegative)
      Finally
        Clipper.ReverseSolution = NegativeOffsetSetting
      End Try
      If oLinesViaClipper Is Nothing Then
        Errors.Add(ParadigmClipperError.ClipperActionInvalidResult)
      ElseIf oLinesViaClipper.Count = 2 Then
        Result = oLinesViaClipper(1)
      Else
        Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
      End If
    End If

    Return OperationSuccessful()

  End Function

  ''' <summary>
  ''' For each node, in order, finds where the previous node's offset edge meets this node's offset
  ''' edge and stores it in Intersect. It stops at the first error. A linked list is used because a
  ''' line-arc join can insert a bridge node before the current one. The walk moves to Next, so that
  ''' inserted node is not visited again.
  ''' </summary>
  Private Function DoOffset() As Boolean

    Dim Nodes As New LinkedList(Of OffsetNode)(_nodes)
    Dim oCurrentNode As LinkedListNode(Of OffsetNode) = Nodes.First
    Do
      ' When neither edge moves, the join is simply the original shared vertex.
      If oCurrentNode.Value.OffsetValue = 0 AndAlso oCurrentNode.PreviousWrap.Value.OffsetValue = 0 Then
        oCurrentNode.Value.Intersect = oCurrentNode.Value.StartPoint
      ElseIf Not oCurrentNode.PreviousWrap.Value.IsArc AndAlso Not oCurrentNode.Value.IsArc Then
        IntersectLineLine(oCurrentNode, oCurrentNode.PreviousWrap)
      ElseIf oCurrentNode.PreviousWrap.Value.IsArc AndAlso oCurrentNode.Value.IsArc Then
        IntersectArcArc(oCurrentNode, oCurrentNode.PreviousWrap)
      Else
        IntersectLineArc(oCurrentNode, oCurrentNode.PreviousWrap)
      End If
      oCurrentNode = oCurrentNode.Next
    Loop While oCurrentNode IsNot Nothing AndAlso Errors.Count <= 0

    If Not OperationSuccessful() Then Return False
    ' Copies the list back so that any bridge nodes inserted while walking become part of _nodes.
    _nodes = Nodes.ToList
    ' ValidateArcs may remove arcs and call DoOffset again. That repeats until a pass removes
    ' nothing.
    ValidateArcs()
    Return OperationSuccessful()

  End Function

  ''' <summary>
  ''' Offsets the polygon made of the node start points by the single shared offset. A miter join
  ''' keeps corners sharp.
  ''' </summary>
  Private Function DoOffsetSimple() As Boolean

    Try
      ' A miter limit of 10000 keeps miters from being squared off, and 0.25 is the arc tolerance
      ' for rounding.
      Dim CPX As New ClipperLib.ClipperOffset(10000, 0.25)
      CPX.AddPath(_nodes.Select(Function(n) n.StartPoint).ToList, ClipperLib.JoinType.jtMiter, ClipperLib.EndType.etClosedPolygon)
      Dim ioOffset As New List(Of List(Of ClipperLib.IntPoint))
      ' MaxOffset equals MinOffset here, so either gives the shared distance.
      CPX.Execute(ioOffset, MaxOffset)
      If ioOffset.Count = 1 Then
        Result = EdgeFactory.BuildLineEdges(ioOffset.Item(0), Clipper)
      Else
        Errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
      End If
    Catch ex As Exception
      Errors.Add(ParadigmClipperError.UnexpectedError)
    End Try

    Return OperationSuccessful()

  End Function

  ''' <summary>
  ''' Reverses the node order and each edge if the outline is clockwise. It then drops nodes
  ''' ValidForOffset rejects and rotates the list so it starts at the left-bottom vertex.
  ''' </summary>
  Private Sub FixOrientationForOffset()
    Dim Polygon As New List(Of ClipperLib.IntPoint)(_nodes.Select(Function(n) n.Edge).ToPolyPath)
    If ParadigmClipper.IsClockwise(Polygon) Then
      _nodes.ForEach(Sub(n) n.Reverse())
      _nodes.Reverse()
    End If
    ' Removing nodes here leaves gaps between neighbours. DoOffset closes them, because joins come
    ' from intersecting offset edges rather than shared vertices.
    Dim oToBeRemoved As New List(Of OffsetNode)(_nodes.Where(Function(n) Not n.ValidForOffset))
    oToBeRemoved.ForEach(Sub(n) _nodes.Remove(n))
    If _nodes.Count = 0 Then Return

    Dim StartPoint As ClipperLib.IntPoint = ParadigmClipper.GetLeftBottomPoint(_nodes.Select(Function(n) n.StartPoint), _nodes(0).Edge)
    Dim oNodes As New Queue(Of OffsetNode)(_nodes)

    ' The queue is turned until its head starts at the chosen point, which keeps the cyclic order
    ' unchanged.
    Do Until oNodes.Peek.StartPoint = StartPoint
      oNodes.Enqueue(oNodes.Dequeue)
    Loop
    _nodes = oNodes.ToList

  End Sub

  ''' <summary>
  ''' Two arcs on the same circle can only join smoothly when they have the same offset. Otherwise
  ''' the join is the crossing of the two offset arcs nearest the start of the current offset arc.
  ''' </summary>
  Private Sub IntersectArcArc(ByVal current As LinkedListNode(Of OffsetNode), ByVal previous As LinkedListNode(Of OffsetNode))
    If current.Value.Arc.CenterPoint.CloseTo(previous.Value.Arc.CenterPoint, Clipper) AndAlso current.Value.Arc.Radius.EqualWithinTolerance(previous.Value.Arc.Radius, current.Value.Edge.AxisTolerance) Then
      If current.Value.OffsetValue.EqualWithinTolerance(previous.Value.OffsetValue, current.Value.Edge.AxisTolerance) Then
        current.Value.Intersect = current.Value.OffsetArc.StartPoint
      Else
        Errors.Add(ParadigmClipperError.InvalidOffsets)
      End If
    Else
      ' For two separate arcs, their offset arcs can cross at up to two points.
      Dim interSections As IEnumerable(Of ClipperLib.IntPoint) = DirectCast(current.Value.OffsetArc, AEdge).GetIntersections(previous.Value.OffsetArc)
      If IntersectionsIsEmpty(interSections, True) Then Return
      If interSections.Count > 1 Then interSections = interSections.OrderBy(Function(p) current.Value.OffsetArc.StartPoint.DistanceTo(p))
      If IntersectionsIsEmpty(interSections, True) Then Return
      current.Value.Intersect = interSections.First
    End If
  End Sub

  ''' <summary>
  ''' Joins a line and an arc. It picks the crossing of the offset line and the offset arc that lies
  ''' on the same side as the original vertex. The reference line starts at the shared vertex and
  ''' points along the line, away from the arc, whichever of the two edges is current.
  ''' </summary>
  Private Sub IntersectLineArc(ByVal current As LinkedListNode(Of OffsetNode), ByVal previous As LinkedListNode(Of OffsetNode))
    Dim oArcNode As LinkedListNode(Of OffsetNode)
    Dim oLineNode As LinkedListNode(Of OffsetNode)
    Dim oReferenceLine As LineEdge
    If current.Value.IsArc AndAlso Not previous.Value.IsArc Then
      oLineNode = previous : oArcNode = current
      oReferenceLine = EdgeFactory.BuildEdge(oLineNode.Value.EndPoint, oLineNode.Value.StartPoint, Clipper)
    ElseIf Not current.Value.IsArc AndAlso previous.Value.IsArc Then
      oLineNode = current : oArcNode = previous
      oReferenceLine = EdgeFactory.BuildEdge(oLineNode.Value.StartPoint, oLineNode.Value.EndPoint, Clipper)
    Else
      Errors.Add(ParadigmClipperError.UnexpectedError)
      Return
    End If
    ' Describes the original vertex relative to the arc centre. Crossings of the offset edges are
    ' matched against this description.
    Dim CurrentInterSectInfo As New IntersectionInfo(current.Value.StartPoint, oArcNode.Value.Arc.CenterPoint, oReferenceLine)
    CurrentInterSectInfo.FixDirection(oArcNode.Value.Arc.IsClockwise, current Is oLineNode)
    Dim interSections As IEnumerable(Of ClipperLib.IntPoint) = DirectCast(oArcNode.Value.OffsetArc, AEdge).GetIntersections(oLineNode.Value.OffsetLine)
    ' If no crossing is found, no error is recorded and Intersect stays empty. ValidateArcs later
    ' removes an arc whose neighbours lack join points.
    If IntersectionsIsEmpty(interSections, False) Then Return
    Dim prefIntersect As New IntersectionInfo
    current.Value.Intersect = SelectIntersection(interSections, CurrentInterSectInfo, oArcNode.Value.Arc.CenterPoint, oReferenceLine, prefIntersect)
    ' A different cross sign means the chosen crossing moved to the other side of the arc centre
    ' from the original vertex.
    If RestrictArc AndAlso Not prefIntersect.IsEmpty AndAlso CurrentInterSectInfo.SignOfCross <> prefIntersect.SignOfCross Then
      ' The line through the arc centre parallel to the source line gives the point on the offset
      ' arc level with the centre.
      interSections = DirectCast(oArcNode.Value.OffsetArc, AEdge).GetIntersections(New LineEdge(oArcNode.Value.Arc.CenterPoint, oArcNode.Value.Arc.CenterPoint + oLineNode.Value.SourceVector, Clipper))
      Dim oSecondPoint As ClipperLib.IntPoint? = SelectIntersection(interSections, CurrentInterSectInfo, oArcNode.Value.Arc.CenterPoint, oReferenceLine, prefIntersect)
      If Not oSecondPoint.HasValue Then Return
      ' The point on the offset line found from the normal through that arc point becomes the
      ' other end of the bridge.
      interSections = oLineNode.Value.OffsetLine.GetIntersections(oSecondPoint.Value, oSecondPoint.Value + oLineNode.Value.OffsetLine.NormalVector)
      ' The bridge is a zero-offset line inserted before the current node. It runs from the arc
      ' end toward the line end in the walking order, and the current node's join is set to
      ' whichever bridge end it touches.
      If current Is oLineNode Then
        current.Value.Intersect = interSections.Single
        current.List.AddBefore(current, New OffsetNode(EdgeFactory.BuildEdge(oSecondPoint.Value, current.Value.Intersect.Value, current.Value.Edge), 0))
      Else
        current.Value.Intersect = oSecondPoint
        current.List.AddBefore(current, New OffsetNode(EdgeFactory.BuildEdge(interSections.Single, oSecondPoint.Value, current.Value.Edge), 0))
      End If
      ' The bridge was inserted behind the walk, so its join point is set here to its own start.
      current.Previous.Value.Intersect = current.Previous.Value.StartPoint
    End If

  End Sub

  ''' <summary>
  ''' Picks one of one or two candidate crossings. With two, it first wants a match on both the dot
  ''' and cross signs of sourceDirection, then a match on the dot sign alone. outInfo stays empty
  ''' when there is only one candidate, and callers use that emptiness to skip the RestrictArc
  ''' check.
  ''' </summary>
  Private Function SelectIntersection(ByVal intersections As IEnumerable(Of ClipperLib.IntPoint), ByVal sourceDirection As IntersectionInfo, ByVal cp As ClipperLib.IntPoint, ByVal referenceLine As LineEdge, ByRef outInfo As IntersectionInfo) As ClipperLib.IntPoint?

    If intersections Is Nothing Then Throw New ArgumentNullException("intersections")
    If intersections.Count < 1 OrElse intersections.Count > 2 Then Throw New ArgumentOutOfRangeException("intersections", "Expects 1 or 2 intersections.")
    If referenceLine Is Nothing Then Throw New ArgumentNullException("referenceLine")
    outInfo = New IntersectionInfo
    If intersections.Count = 1 Then Return intersections.Single
    Dim oList As New List(Of IntersectionInfo)(intersections.Select(Function(pt) New IntersectionInfo(pt, cp, referenceLine)))
    Dim Q = From i As IntersectionInfo In oList
            Where i.SignOfDot = sourceDirection.SignOfDot AndAlso i.SignOfCross = sourceDirection.SignOfCross
    If Q.Count = 1 Then
      outInfo = Q.Single
    Else
      Q = From i As IntersectionInfo In oList
          Where i.SignOfDot = sourceDirection.SignOfDot
      If Q.Count = 1 Then outInfo = Q.Single
    End If
    If Not outInfo.IsEmpty Then Return outInfo.Intersection

    ' Both candidates matching, or neither, is ambiguous. An error is recorded and Nothing
    ' returned.
    Errors.Add(ParadigmClipperError.OffsetIntersectionExpected)
    Return Nothing

  End Function

  ''' <summary>
  ''' Joins two offset lines. Parallel neighbours meet only if the current offset line starts on the
  ''' previous one, which is the case for collinear edges with the same offset. Any other pair must
  ''' cross at exactly one point.
  ''' </summary>
  Private Sub IntersectLineLine(ByVal current As LinkedListNode(Of OffsetNode), ByVal previous As LinkedListNode(Of OffsetNode))
    If ClipperLib.IntPoint.SignOfCross(current.Value.SourceVector, previous.Value.SourceVector) = 0 Then
      If previous.Value.OffsetLine.PointOnEdge(current.Value.OffsetLine.StartPoint) Then
        current.Value.Intersect = current.Value.OffsetLine.StartPoint
      Else
        Errors.Add(ParadigmClipperError.OffsetIntersectionExpected)
      End If
    Else
      Dim interSections As IEnumerable(Of ClipperLib.IntPoint) = DirectCast(current.Value.OffsetLine, AEdge).GetIntersections(previous.Value.OffsetLine)
      If interSections.Count = 1 Then
        current.Value.Intersect = interSections.Single
      Else
        Errors.Add(ParadigmClipperError.OffsetIntersectionExpected)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns True for no points. An error is recorded only when addError is set, so callers can
  ''' choose to skip silently.
  ''' </summary>
  Private Function IntersectionsIsEmpty(ByVal pts As IEnumerable(Of ClipperLib.IntPoint), ByVal addError As Boolean) As Boolean
    If pts.Count > 0 Then Return False
    If addError Then Errors.Add(ParadigmClipperError.OffsetIntersectionExpected)
    Return True
  End Function

  Private Function OperationSuccessful() As Boolean
    Return Errors.Count = 0
  End Function

  ''' <summary>
  ''' Removes arcs whose offset part ran backwards or lost a join point, then runs the offset again
  ''' without them. An arc whose endpoints, seen from its centre, are at a right angle or more is
  ''' always kept if it has both join points.
  ''' </summary>
  Private Sub ValidateArcs()

    Dim Arcs As IList(Of OffsetNode) = _nodes.Where(Function(n) n.IsArc).ToList
    If Arcs.Count < 1 Then Return
    Dim NewNodes As New LinkedList(Of OffsetNode)(_nodes)
    Dim RemoveArc As Boolean
    Dim Node As LinkedListNode(Of OffsetNode)
    Dim NextIntersectVector, IntersectVector, EndVector, StartVector As ClipperLib.IntPoint
    Dim ArcSign, OffsetSign As Short
    For Each CurrentArc As OffsetNode In Arcs
      Node = NewNodes.Find(CurrentArc)
      If Node Is Nothing Then Continue For
      ' An arc needs a join point at both its start and its end (the next node's Intersect).
      ' Without both it is removed.
      RemoveArc = Not (Node.Value.Intersect.HasValue AndAlso Node.NextWrap.Value.Intersect.HasValue)
      If Not RemoveArc Then
        StartVector = CurrentArc.Arc.StartPoint - CurrentArc.Arc.CenterPoint
        EndVector = CurrentArc.Arc.EndPoint - CurrentArc.Arc.CenterPoint
        ' A non-positive dot sign means the arc spans at least a quarter turn. Such arcs are not
        ' checked further.
        If ClipperLib.IntPoint.SignOfDotProduct(StartVector, EndVector) < 1 Then Continue For
        IntersectVector = CurrentArc.Intersect.Value - CurrentArc.Arc.CenterPoint
        NextIntersectVector = Node.NextWrap.Value.Intersect.Value - CurrentArc.Arc.CenterPoint
        ' The arc's turning direction is compared with the turning from its own join point to the
        ' next one. For example, with the centre at the origin, start (10,0) and end (0,10) turn
        ' counterclockwise (cross 100). Joins at (0,12) then (12,0) turn the opposite way, so the
        ' arc would be removed.
        ArcSign = ClipperLib.IntPoint.SignOfCross(StartVector, EndVector)
        OffsetSign = ClipperLib.IntPoint.SignOfCross(IntersectVector, NextIntersectVector)
        ' The check applies only if a join point is off the direction of the original start or
        ' end. Joins lying exactly on both keep the arc.
        If ClipperLib.IntPoint.SignOfCross(StartVector, IntersectVector) <> 0 Then RemoveArc = Not (ArcSign = OffsetSign)
        If Not RemoveArc AndAlso ClipperLib.IntPoint.SignOfCross(NextIntersectVector, EndVector) <> 0 Then RemoveArc = Not (ArcSign = OffsetSign)
      End If
      If RemoveArc Then NewNodes.Remove(CurrentArc)
    Next

    ' Only a change in node count triggers a new pass, so each recursive DoOffset works on fewer
    ' nodes.
    If NewNodes.Count <> _nodes.Count Then
      _nodes = NewNodes.ToList
      DoOffset()
    End If
  End Sub

End Class
End Namespace
