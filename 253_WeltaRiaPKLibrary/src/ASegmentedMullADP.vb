''' <summary>
''' Mull split into an ordered list of AMullSegmentADP children, each back-linked to this owner. A
''' recalculation arriving from a child reshapes this mull so that it spans from the first segment
''' to the last. Any other recalculation first updates this mull through the base, then cuts its
''' shape into one piece per segment, using the segment's bounding parametric or a generated
''' rectangle that fills the gap, and copies each intersection into the segment. The segments are
''' then recalculated while a flag makes this object ignore the recalculations they send back. The
''' cutting relies on the list being ordered by StartX for vertical mulls and by StartY for
''' horizontal ones.
''' </summary>
Public MustInherit Class ASegmentedMullADP
    Inherits AMullADP

#Region "  Members  "
    ''' <summary>
    ''' The add, insert and remove methods keep each segment's SegmentedADP back-reference in step
    ''' with membership in this list.
    ''' </summary>
    Private oSegments As New List(Of AMullSegmentADP)
    ''' <summary>
    ''' True only while this object recalculates its own segments; it stops their forwarded
    ''' recalculations from re-entering.
    ''' </summary>
    Private m_RecalculatingChildren As Boolean
#End Region
#Region "  Properties  "
    Protected ReadOnly Property Segments() As List(Of AMullSegmentADP)
        Get
            Return oSegments
        End Get
    End Property

    ''' <summary>
    ''' Returns a copy as an array, so callers can't reorder or change the list itself.
    ''' </summary>
    Public Overloads Function GetSegments() As AMullSegmentADP()
        Return Segments.ToArray()
    End Function

#End Region
#Region "  Methods  "
    ''' <summary>
    ''' Compares by reference and returns the first match, or Nothing; passing Nothing finds the
    ''' first segment that has no bounding parametric.
    ''' </summary>
    Public Function GetSegmentByBoundingADP(ByVal BoundingADP As AAdvacnedDrawingParametric) As AMullSegmentADP
        For Each oSeg In Segments
            If oSeg.BoundingADP Is BoundingADP Then Return oSeg
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Duplicates are refused with False; unlike InsertSegmentInOrder, the segment is appended at
    ''' the end without regard to position.
    ''' </summary>
    Public Function AddSegment(ByVal SourceSegment As AMullSegmentADP) As Boolean
        If Segments.Contains(SourceSegment) Then Return False
        Segments.Add(SourceSegment)
        SourceSegment.SegmentedADP = Me
        Return True
    End Function

    ''' <summary>
    ''' AddSegment's results are dropped, so duplicates in the input are skipped silently.
    ''' </summary>
    Public Sub AddSegments(ByVal segments As IEnumerable(Of AMullSegmentADP))
        For Each pSeg In segments
            AddSegment(pSeg)
        Next
    End Sub

    ''' <summary>
    ''' Inserts before the first segment whose start on the mull's axis is greater; with StartX 0,
    ''' 50 and 100 on a vertical mull, a new segment at 75 lands at index 2, one at 50 lands after
    ''' the existing 50, and one at 120 is appended.
    ''' </summary>
    Public Function InsertSegmentInOrder(ByVal SourceSegment As AMullSegmentADP) As Boolean
        If Segments.Contains(SourceSegment) Then Return False

        Dim ReplaceIndex As Integer = -1
        If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then
            For I As Integer = 0 To Segments.Count - 1
                If Segments(I).StartX > SourceSegment.StartX Then
                    ReplaceIndex = I
                    Exit For
                End If
            Next
        Else
            For I As Integer = 0 To Segments.Count - 1
                If Segments(I).StartY > SourceSegment.StartY Then
                    ReplaceIndex = I
                    Exit For
                End If
            Next
        End If

        If ReplaceIndex < 0 Then
            Segments.Add(SourceSegment)
        Else
            Segments.Insert(ReplaceIndex, SourceSegment)
        End If

        SourceSegment.SegmentedADP = Me
        Return True
    End Function

    Public Function RemoveSegment(ByVal SourceSegment As AMullSegmentADP) As Boolean
        Dim SourceIndex As Integer = Segments.IndexOf(SourceSegment)
        If SourceIndex >= 0 Then
            RemoveSegementAt(SourceIndex)
            Return True
        End If
        Return False
    End Function

    Public Sub RemoveAllSegments()
        ' Walks backwards so each removal doesn't shift indexes still to be visited.
        For I As Integer = Segments.Count - 1 To 0 Step -1
            RemoveSegementAt(I)
        Next
    End Sub

    ''' <summary>
    ''' The back-reference is cleared first, so the detached segment stops forwarding recalculations
    ''' to this owner.
    ''' </summary>
    Private Sub RemoveSegementAt(ByVal index As Integer)
        Segments(index).SegmentedADP = Nothing
        Segments.RemoveAt(index)
    End Sub
#End Region

#Region "  Base Class Overrides  "
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Re-entry during the segment pass is dropped here, before the base does any work.
        If m_RecalculatingChildren Then Return
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If m_RecalculatingChildren Then Return
        If RecalculationDirection = RecalculationDirections.FromChild Then

            ' A single segment is copied as it is; with no segments the shape is left unchanged
            ' before the base runs.
            If Segments.Count = 1 Then
                SimpleCopyFromExisting(Segments(0))
            ElseIf Segments.Count <> 0 Then
                'Update the mull bound to span all of the children
                Dim StartSegment As AMullSegmentADP = Segments(0)
                Dim EndSegment As AMullSegmentADP = Segments(Segments.Count - 1)
                ' The spanning shape starts from the last segment and then has its span along the
                ' mull's axis replaced; for a vertical mull whose first segment has StartX 10 and
                ' whose last has EndX 90, it gets StartX 10 and Width 80.
                Dim oCenterPieceParamShape As New GeneralShapeParametric(Segments(Segments.Count - 1))
                If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then
                    oCenterPieceParamShape.StartX = StartSegment.StartX
                    oCenterPieceParamShape.Width = EndSegment.EndX - oCenterPieceParamShape.StartX
                    ' The cross-axis start is taken from the segment that triggered the
                    ' recalculation, when one is given.
                    If LastRecalculationSource IsNot Nothing Then
                        oCenterPieceParamShape.StartY = LastRecalculationSource.StartY
                    End If
                Else
                    oCenterPieceParamShape.StartY = StartSegment.StartY
                    oCenterPieceParamShape.Height = EndSegment.EndY - oCenterPieceParamShape.StartY
                    If LastRecalculationSource IsNot Nothing Then
                        oCenterPieceParamShape.StartX = LastRecalculationSource.StartX
                    End If
                End If
                oCenterPieceParamShape.Recalculate()
                SimpleCopyFromExisting(oCenterPieceParamShape)
            End If

            MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        Else
            ' The base runs first, so the cutting below uses this mull's updated bounds.
            MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

            If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then
                Dim CurX As Double = StartX
                For I As Integer = 0 To Segments.Count - 1
                    Dim CurrentSegment As AMullSegmentADP = Segments(I)
                    Dim bndObject As AAdvacnedDrawingParametric = CurrentSegment.BoundingADP
                    Dim BoundingCutter As AAdvacnedDrawingParametric
                    ' A segment without a bounding parametric gets a rectangle over this mull's
                    ' full height, running from the current X to where the next segment or its
                    ' bounding parametric begins, or to this mull's EndX for the last segment.
                    If bndObject Is Nothing Then
                        BoundingCutter = New GeneralShapeParametric()
                        BoundingCutter.Shape = ExtendedShapes.Rectangle
                        BoundingCutter.StartY = StartY
                        BoundingCutter.Height = Height
                        BoundingCutter.StartX = CurX
                        Dim NextEndX As Double
                        If I = Segments.Count - 1 Then
                            NextEndX = EndX
                        Else
                            Dim NextSegment As AMullSegmentADP = Segments(I + 1)
                            If NextSegment.BoundingADP Is Nothing Then
                                NextEndX = NextSegment.StartX
                            Else
                                NextEndX = NextSegment.BoundingADP.StartX
                            End If
                        End If
                        ' For a mull from X 0 to 300 whose second segment is bounded from X 120,
                        ' the first segment's cutter spans 0 to 120.
                        BoundingCutter.Width = NextEndX - CurX
                        BoundingCutter.Recalculate()
                    Else
                        BoundingCutter = bndObject
                    End If

                    Dim IntObj As AAdvacnedDrawingParametric = GetIntersectionObject(BoundingCutter)

                    ' Only a non-empty intersection replaces the segment's shape; otherwise the
                    ' segment keeps its previous geometry.
                    If IntObj IsNot Nothing AndAlso IntObj.Components.Count > 0 Then
                        CurrentSegment.SimpleCopyFromExisting(IntObj)
                    End If

                    ' The next cutter starts where this one ends, so generated cutters fill the
                    ' gaps between bounded ones.
                    CurX = DirectCast(BoundingCutter, AAdvacnedDrawingParametric).EndX
                Next
            Else
                ' Mirrors the vertical branch, using Y, the full width and EndY.
                Dim CurY As Double = StartY
                For I As Integer = 0 To Segments.Count - 1
                    Dim CurrentSegment As AMullSegmentADP = Segments(I)
                    Dim bndObject As AAdvacnedDrawingParametric = CurrentSegment.BoundingADP
                    Dim BoundingCutter As AAdvacnedDrawingParametric
                    If bndObject Is Nothing Then
                        BoundingCutter = New GeneralShapeParametric()
                        BoundingCutter.Shape = ExtendedShapes.Rectangle
                        BoundingCutter.StartX = StartX
                        BoundingCutter.Width = Width
                        BoundingCutter.StartY = CurY
                        Dim NextEndY As Double
                        If I = Segments.Count - 1 Then
                            NextEndY = EndY
                        Else
                            Dim NextSegment As AMullSegmentADP = Segments(I + 1)
                            If NextSegment.BoundingADP Is Nothing Then
                                NextEndY = NextSegment.StartY
                            Else
                                NextEndY = NextSegment.BoundingADP.StartY
                            End If
                        End If
                        BoundingCutter.Height = NextEndY - CurY
                        BoundingCutter.Recalculate()
                    Else
                        BoundingCutter = bndObject
                    End If

                    Dim IntObj As AAdvacnedDrawingParametric = GetIntersectionObject(BoundingCutter)


                    If IntObj IsNot Nothing AndAlso IntObj.Components.Count > 0 Then
                        CurrentSegment.SimpleCopyFromExisting(IntObj)
                    End If
                    CurY = BoundingCutter.EndY
                Next
            End If

            Try
                ' Segments forward their recalculation back here as FromChild; the flag makes
                ' those calls return at once, and Finally clears it even on failure so that later
                ' recalculations are not ignored.
                m_RecalculatingChildren = True
                For Each pSegment In Segments
                    pSegment.Recalculate()
                Next
            Finally
                m_RecalculatingChildren = False
            End Try

        End If

    End Sub

#End Region

#Region " Serialization - Common Code - Do Not Modify "

    ''' <summary>
    ''' Adds no elements of its own, so the segment list is not written by this class.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim LoadResults As String = ""
        Select Case SourceNode.Name
            Case Else
                LoadResults &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return LoadResults
    End Function
#End Region

End Class
