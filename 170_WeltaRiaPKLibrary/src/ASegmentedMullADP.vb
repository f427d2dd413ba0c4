Option Explicit On
Option Strict On

Imports System.Collections.Generic
Imports System.Xml


''' <summary>
''' Represents a segmented mull
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ASegmentedMullADP
    Inherits AMullADP


#Region " Fields "
    ''' <summary>
    ''' EUEFManagerRecalculate treats the first and last items as the two ends of the mull, so
    ''' order by increasing StartX or StartY matters. Only InsertSegmentInOrder keeps that
    ''' order; AddSegment appends.
    ''' </summary>
    Private oSegments As New List(Of AMullSegmentADP)
    Private m_oGridManager As AADPGridManager
    Private m_ResetGridManager As Boolean
    ''' <summary>
    ''' Set while the segments are recalculated, so their calls back into Recalculate and
    ''' EUEFManagerRecalculate return at once instead of looping.
    ''' </summary>
    Private m_RecalculatingChildren As Boolean
#End Region

#Region " Properties and Events "
    ''' <summary>
    ''' Gets the list of child Segments
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property Segments() As List(Of AMullSegmentADP)
        Get
            Return Me.oSegments
        End Get
    End Property

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Gets an array of the segments
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSegments() As AMullSegmentADP()
        ' Returns a new array, so changes to it do not touch the segment list.
        Return Me.Segments.ToArray
    End Function

    ''' <summary>
    ''' Used to Get a Segmented by BoundingADP
    ''' </summary>
    ''' <param name="BoundingADP">AAdvacnedDrawingParametric</param>
    ''' <returns>AMullSegmentADP or Nothing</returns>
    ''' <remarks></remarks>
    Public Function GetSegmentByBoundingADP(ByVal BoundingADP As AAdvacnedDrawingParametric) As AMullSegmentADP
        For Each oSegment As AMullSegmentADP In Segments
            ' Compares by reference; returns the first match, or Nothing when no segment is
            ' bound to that ADP.
            If oSegment.BoundingADP Is BoundingADP Then Return oSegment
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a mull Segments
    ''' </summary>
    ''' <param name="SourceSegment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddSegment(ByVal SourceSegment As AMullSegmentADP) As Boolean
        ' A segment already in the list is ignored and False is returned. Otherwise it is
        ' appended regardless of its position, and its owner is set to this mull.
        If Not Segments.Contains(SourceSegment) Then
            Segments.Add(SourceSegment)
            SourceSegment.SegmentedADP = Me
            Me.m_ResetGridManager = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Takes an oederable enumerable of segemnts and adds them to the Segmented ADP.
    ''' </summary>
    ''' <param name="segments">The list of segments to add.</param>
    ''' <remarks></remarks>
    Public Sub AddSegments(ByVal segments As IEnumerable(Of AMullSegmentADP))
        ' Keeps the input order because AddSegment appends; duplicates are skipped.
        For Each segment As AMullSegmentADP In segments
            Me.AddSegment(segment)
        Next
    End Sub

    ''' <summary>
    ''' Inserts a mull Segments adhearing to it's order
    ''' </summary>
    ''' <param name="SourceSegment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertSegmentInOrder(ByVal SourceSegment As AMullSegmentADP) As Boolean
        ' Inserts before the first segment that starts further along the mull. A new segment
        ' with the same start as an existing one goes after it. For example, starts 0, 10, 20
        ' and a new start of 15 give index 2.
        If Not Segments.Contains(SourceSegment) Then
            Dim nIdex As Integer = -1
            If MullOrientation = MullOrientations.Horizontal Then
                For I As Integer = 0 To Segments.Count - 1
                    If Segments(I).StartX > SourceSegment.StartX Then
                        nIdex = I
                        Exit For
                    End If
                Next
            Else
                For I As Integer = 0 To Segments.Count - 1
                    If Segments(I).StartY > SourceSegment.StartY Then
                        nIdex = I
                        Exit For
                    End If
                Next
            End If
            ' No later segment was found, which includes an empty list, so the new one goes at
            ' the end.
            If nIdex < 0 Then
                Segments.Add(SourceSegment)
            Else
                Segments.Insert(nIdex, SourceSegment)
            End If
            SourceSegment.SegmentedADP = Me
            Me.m_ResetGridManager = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes a Segments
    ''' </summary>
    ''' <param name="SourceSegment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RemoveSegment(ByVal SourceSegment As AMullSegmentADP) As Boolean
        Dim nIndex As Integer = Segments.IndexOf(SourceSegment)
        If nIndex >= 0 Then
            RemoveSegementAt(nIndex)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes all the Segments
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveAllSegments()
        ' Runs backwards so each removal leaves the indexes still to visit unchanged.
        For I As Integer = Segments.Count - 1 To 0 Step -1
            RemoveSegementAt(I)
        Next
    End Sub

    ''' <summary>
    ''' Helper Method for removing the segments
    ''' </summary>
    ''' <param name="index"></param>
    ''' <remarks></remarks>
    Private Sub RemoveSegementAt(ByVal index As Integer)
        ' The owner is cleared before removal, so the segment no longer calls Recalculate on
        ' this mull.
        Segments(index).SegmentedADP = Nothing
        Segments.RemoveAt(index)
        Me.m_ResetGridManager = True
    End Sub

    ''' <summary>
    ''' Overrides Recalculate in order to exit if it is recalculating the children
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <param name="LastRecalculationSource"></param>
    ''' <param name="RecalculationDirection"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'If not calling itself then call the base recalculate
        If Not Me.m_RecalculatingChildren Then
            ' Segments recalculated from EUEFManagerRecalculate call back here; the flag
            ' breaks that cycle.
            MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    ''' <summary>
    ''' Overrides the ADP Manager generic handler for EUEF managers.
    ''' </summary>
    ''' <param name="RecalculationSource">The source of the recalculation</param>
    ''' <param name="LastRecalculationSource">The last source of the recalculation</param>
    ''' <param name="RecalculationDirection">The direction of the recalcualtion</param>
    ''' <remarks></remarks>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'If recalculating the children then exit
        If Me.m_RecalculatingChildren Then Exit Sub
        'If the recalculation direction is from the child then only recalculate the collective boundary of the segments
        If RecalculationDirection = RecalculationDirections.FromChild Then
            ' Coming from a child, the mull only refits to the span of its segments. One
            ' segment is copied whole. With several, the last segment's shape is stretched
            ' from the first segment's start to the last segment's end. For example,
            ' horizontal segments at 0–30 and 32–60 give StartX 0 and Width 60. With no
            ' segments the mull keeps its own shape.
            If Me.Segments.Count = 1 Then
                Me.SimpleCopyFromExisting(Me.Segments.Item(0))
            ElseIf Me.Segments.Count <> 0 Then
                Dim oStartM As AMullSegmentADP = Me.Segments.Item(0)
                Dim oEndM As AMullSegmentADP = Me.Segments.Item(Me.Segments.Count - 1)
                ' Starting from the last segment keeps its position and size across the mull;
                ' only the extent along the mull is replaced.
                Dim oRectangle As New GeneralShapeParametric(Me.Segments.Item(Me.Segments.Count - 1))
                If Me.MullOrientation = MullOrientations.Horizontal Then
                    oRectangle.StartX = oStartM.StartX
                    oRectangle.Width = oEndM.EndX - oRectangle.StartX
                Else
                    oRectangle.StartY = oStartM.StartY
                    oRectangle.Height = oEndM.EndY - oRectangle.StartY
                End If
                Me.SimpleCopyFromExisting(oRectangle)
            End If
            'Also force the base ADP manager to recalculate
            MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        Else
            'First recalculate the mull itself
            MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

            'Then adjust the child segments to the mull lines
            Dim nPos As Double
            ' Walks the segments along the mull. Each one uses its BoundingADP, or else a
            ' temporary rectangle running from the end of the previous piece to the start of
            ' the next segment, or to the mull's end for the last one. For example, with mull
            ' StartX 0 and the next segment bounded at StartX 40, the temporary width is 40.
            Dim oM As AMullSegmentADP
            Dim oAdjoiningADP As AAdvacnedDrawingParametric
            Dim oCurrentADP As AAdvacnedDrawingParametric
            Dim oL As AMullSegmentADP
            Dim nEndX As Double
            If Me.MullOrientation = MullOrientations.Horizontal Then
                nPos = Me.StartX
                For I As Integer = 0 To Me.Segments.Count - 1
                    oM = Me.Segments(I)
                    oCurrentADP = oM.BoundingADP
                    If oCurrentADP Is Nothing Then
                        oCurrentADP = New GeneralShapeParametric 'Use a temporary rectangle
                        oCurrentADP.Shape = ExtendedShapes.Rectangle
                        oCurrentADP.StartY = Me.StartY
                        oCurrentADP.Height = Me.Height
                        oCurrentADP.StartX = nPos
                        If I = Me.Segments.Count - 1 Then
                            nEndX = Me.EndX
                        Else
                            oL = Me.Segments(I + 1)
                            If oL.BoundingADP Is Nothing Then
                                ' Without a bounding ADP, the next segment's own start marks
                                ' the end of this gap.
                                nEndX = oL.StartX
                            Else
                                nEndX = oL.BoundingADP.StartX
                            End If
                        End If
                        oCurrentADP.Width = nEndX - nPos
                        oCurrentADP.Recalculate()
                    End If
                    ' A segment takes the intersection's shape only when it has components;
                    ' otherwise the segment keeps its current shape.
                    oAdjoiningADP = Me.GetIntersectionObject(oCurrentADP)

                    If Not oAdjoiningADP Is Nothing AndAlso oAdjoiningADP.Components.Count > 0 Then
                        oM.SimpleCopyFromExisting(oAdjoiningADP)
                    End If

                    ' The next temporary rectangle starts where this piece ends, whether this
                    ' piece was a bounding ADP or a temporary rectangle.
                    nPos = oCurrentADP.EndX
                Next
            Else
                nPos = Me.StartY
                For I As Integer = 0 To Me.Segments.Count - 1
                    oM = Me.Segments(I)
                    oCurrentADP = oM.BoundingADP
                    If oCurrentADP Is Nothing Then
                        oCurrentADP = New GeneralShapeParametric 'Use a temporary rectangle
                        oCurrentADP.Shape = ExtendedShapes.Rectangle
                        oCurrentADP.StartX = Me.StartX
                        oCurrentADP.Width = Me.Width
                        oCurrentADP.StartY = nPos
                        If I = Me.Segments.Count - 1 Then
                            nEndX = Me.EndY
                        Else
                            oL = Me.Segments(I + 1)
                            If oL.BoundingADP Is Nothing Then
                                nEndX = oL.StartY
                            Else
                                nEndX = oL.BoundingADP.StartY
                            End If
                        End If
                        oCurrentADP.Height = nEndX - nPos
                        oCurrentADP.Recalculate()
                    End If
                    oAdjoiningADP = Me.GetIntersectionObject(oCurrentADP)

                    If Not oAdjoiningADP Is Nothing AndAlso oAdjoiningADP.Components.Count > 0 Then
                        oM.SimpleCopyFromExisting(oAdjoiningADP)
                    End If

                    nPos = oCurrentADP.EndY
                Next
            End If
            ' The flag is set only for the segment pass. Finally clears it even if a segment
            ' throws, since a flag left set would make this mull ignore every later
            ' recalculation.
            Try
                Me.m_RecalculatingChildren = True
                For Each oSegment As AMullSegmentADP In Me.Segments
                    oSegment.Recalculate()
                Next
            Finally
                Me.m_RecalculatingChildren = False
            End Try
        End If
    End Sub

#End Region

#Region " XML Methods "

    ''' <summary>
    ''' Adds all required custom serialization data to the stream writer.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        ' Adds nothing of its own; the segments are not written by this method.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
    End Sub

    ''' <summary>
    ''' Loads all of the XML data specific to this segmented mull ADP
    ''' </summary>
    ''' <param name="SourceNode"></param>
    ''' <param name="FoundStandardValue"></param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <returns></returns>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case Else
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return sReturn
    End Function
#End Region

End Class
