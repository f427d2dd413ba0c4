' Models a chain of parametric ELM items that behaves as one AELMParametric, with each operation
' delegating to the ordered child list. Geometry operations (rotate, translate, flip) are applied
' to every child and to the chain's own reference lines, and then
' RecalcuatePropertiesFromComponents rebuilds the derived properties. Items are joined through
' AddELMItem: a new item is moved onto an unused connection point of a reference item that has the
' same key, then turned by RelativeRotationalAngle. Unused points are points that no other point
' in the chain lies on within 0.001 in X and Y. SetLength rescales the items and re-joins them in
' their existing order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Xml.Linq
Imports WeltaRia
Imports ZALDETIA.SharedLibrary

''' <summary>
''' Composite ELM whose components, length, drawing and connection points are the union or sum of
''' its child items, kept in join order.
''' </summary>
Public Class ELMChainParametric : Inherits AELMParametric

#Region " Fields "

    ''' <summary>
    ''' Ordered child items; the last entry is the default reference when a new item is appended,
    ''' and every joined item gets this chain as its ParentELMParametric.
    ''' </summary>
    Private oELMItems As List(Of AELMParametric)
    ''' <summary>
    ''' Angle passed to each item's Rotate when it is joined, in the same unit as the Radians
    ''' argument of Rotate; it is zero unless set.
    ''' </summary>
    Private dRelativeRotationalAngle As Double
    Private dStartingItemBorderAngle As Double
    Private dEndingItemBorderAngle As Double
#End Region 'Fields

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        oELMItems = New List(Of AELMParametric)

    End Sub

    ''' <summary>
    ''' Disposes the base state first, then each child, then empties the list so the chain holds no
    ''' disposed items.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        For Each oELM As AELMParametric In Me.oELMItems
            oELM.Dispose()
        Next
        oELMItems.Clear()
    End Sub

    ''' <summary>
    ''' Copy constructor: builds an empty list first, then deep-copies the source's items, starting
    ''' and ending items through CopyFromExisting.
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As ELMChainParametric)
        Me.New()
        Me.CopyFromExisting(SourceELMParametric)
    End Sub

#End Region 'Constructors

#Region " Properties "

    ''' <summary>
    ''' Read-only wrapper over the live list, so callers see later additions but must go through
    ''' AddELMItem, AddStandardELMItem, SetLength or Clear to change it.
    ''' </summary>
    Public ReadOnly Property ELMItems() As ReadOnlyCollection(Of AELMParametric)
        Get
            Return oELMItems.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the chain is empty rather than throwing.
    ''' </summary>
    Public ReadOnly Property FirstELMItem() As AELMParametric
        Get
            If Me.ELMItems.Count > 0 Then
                Return Me.ELMItems.Item(0)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LastELMItem() As AELMParametric
        Get
            If Me.ELMItems.Count > 0 Then
                Return Me.ELMItems.Item(Me.ELMItems.Count - 1)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Raises OnPropertyChanged on every set; SetLength writes the backing field directly so no
    ''' notification fires while it temporarily zeroes the angle.
    ''' </summary>
    Public Property RelativeRotationalAngle() As Double
        Get
            Return dRelativeRotationalAngle
        End Get
        Set(ByVal value As Double)
            dRelativeRotationalAngle = value
            OnPropertyChanged("RelativeRotationalAngle")
        End Set
    End Property

#End Region 'Properties

#Region " Methods "
    Public Overrides ReadOnly Property ELMType() As ELMParametricTypes
        Get
            Return ELMParametricTypes.ELMChain
        End Get
    End Property


    ''' <summary>
    ''' Concatenates each child's Components in chain order on every read, so the returned list is
    ''' new and edits to it do not reach the children.
    ''' </summary>
    Public Overrides Property Components() As Generic.List(Of IComponent)
        Get
            Dim oAllComponents As New Generic.List(Of IComponent)
            Dim oELM As AELMParametric
            For Each oELM In Me.ELMItems
                oAllComponents.AddRange(oELM.Components)
            Next oELM
            Return oAllComponents
        End Get
        Set(ByVal value As Generic.List(Of IComponent))
            ' The component set is always derived from the children, so assigning it is rejected
            ' with an exception.
            Throw New Exception("Cannot Set Components Explicitly for ELM Chains")
        End Set
    End Property

    ''' <summary>
    ''' Reads as the plain sum of child lengths, for example items of 2 and 3 give 5; setting it
    ''' rescales the children through SetLength.
    ''' </summary>
    Public Overrides Property Length() As Double
        Get
            Dim dTotalLength As Double = 0
            Dim oELM As AELMParametric
            For Each oELM In Me.ELMItems
                dTotalLength = dTotalLength + oELM.Length
            Next oELM
            Return dTotalLength
        End Get
        Set(ByVal value As Double)
            Me.SetLength(value)
        End Set
    End Property

    ''' <summary>
    ''' True only when every child is valid; an empty chain is valid because the loop never runs.
    ''' </summary>
    Public Overrides Function ValidForDrawing() As Boolean
        Dim oELM As AELMParametric
        For Each oELM In Me.ELMItems
            If Not oELM.ValidForDrawing Then Return False
        Next oELM
        Return True
    End Function

    ''' <summary>
    ''' Returns nothing at all if any child is invalid; otherwise each child's drawing objects in
    ''' chain order, with oALLayers handed to each child by reference so all of them can add layers
    ''' to it.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim oAllDrawingObjects As New ArrayList
        If Me.ValidForDrawing Then
            For Each oELM As AELMParametric In Me.ELMItems
                Dim oIDrawObj As Object
                For Each oIDrawObj In oELM.DrawMeLayers(oALLayers)
                    oAllDrawingObjects.Add(oIDrawObj)
                Next
            Next
            ' Dimension reports are drawn once for the whole chain, after all child geometry.
            oAllDrawingObjects.AddRange(MyBase.DrawDimensionReports(Me.DimensionReportingSettings))
        End If
        Return oAllDrawingObjects
    End Function


    ''' <summary>
    ''' Keys are the children's own keys, so duplicates across items are possible and are kept.
    ''' </summary>
    Public Overrides Function GetAllConnectionPoints() As List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oAllConnectionPoint As New List(Of Generic.KeyValuePair(Of String, PointD))
        Dim oELM As AELMParametric

        For Each oELM In Me.ELMItems
            oAllConnectionPoint.AddRange(oELM.GetAllConnectionPoints)
        Next oELM

        Return oAllConnectionPoint
    End Function

    ''' <summary>
    ''' With zero or one item every point counts as unused, because coincident points are looked for
    ''' only in chains of two or more items.
    ''' </summary>
    Public Overrides Function GetAllUnusedConnectionPoints() As List(Of KeyValuePair(Of String, PointD))
        Dim oAllUnusedConnectionPoints As New Generic.List(Of Generic.KeyValuePair(Of String, PointD))
        If Me.ELMItems.Count > 1 Then
            Dim oAllConnectionPoints As Generic.List(Of Generic.KeyValuePair(Of String, PointD))
            Dim oAllConnectionPoints1 As Generic.List(Of Generic.KeyValuePair(Of String, PointD))

            Dim oUsedConnectionPoints As New Generic.Dictionary(Of PointD, String)

            oAllConnectionPoints = Me.GetAllConnectionPoints
            oAllConnectionPoints1 = Me.GetAllConnectionPoints
            Dim iIndex As Integer
            Dim iIndex1 As Integer
            Dim oIndex As Generic.KeyValuePair(Of String, PointD)
            Dim oIndex1 As Generic.KeyValuePair(Of String, PointD)

            ' Compares every point with every other point of the same list; a point counts as used
            ' if any other point lies within 0.001 in both X and Y, for example (10,0) and
            ' (10.0004,0).
            For iIndex = 0 To oAllConnectionPoints.Count - 1
                For iIndex1 = 0 To oAllConnectionPoints1.Count - 1
                    oIndex = oAllConnectionPoints(iIndex)
                    oIndex1 = oAllConnectionPoints1(iIndex1)

                    ' The index check stops a point from matching itself.
                    If iIndex <> iIndex1 And Math.Abs(oIndex.Value.X - oIndex1.Value.X) < 0.001 And Math.Abs(oIndex.Value.Y - oIndex1.Value.Y) < 0.001 Then
                        If Not oUsedConnectionPoints.ContainsKey(oIndex.Value) Then
                            oUsedConnectionPoints.Add(oIndex.Value, oIndex.Key)
                            ' Only the inner loop ends here; the first match is enough to mark
                            ' this point, and the outer loop still checks the partner point when
                            ' its own turn comes.
                            Exit For
                        End If
                    End If
                Next
            Next

            ' Fetches the points again and keeps only those whose value was never recorded as
            ' used.
            For Each oIndex In Me.GetAllConnectionPoints
                If Not oUsedConnectionPoints.ContainsKey(oIndex.Value) Then
                    oAllUnusedConnectionPoints.Add(oIndex)
                End If
            Next
        Else
            oAllUnusedConnectionPoints.AddRange(Me.GetAllConnectionPoints)
        End If

        Return oAllUnusedConnectionPoints
    End Function
    ''' <summary>
    ''' Rotates every child and the three reference lines about the same pivot, keeping the chain
    ''' consistent, and accumulates the angle in RotationAngle.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)
        ' A zero angle returns early, so RotationAngle and the derived properties stay untouched.
        If MathHelpers.AngleIsZero(Radians, True) Then Exit Sub
        For Each oELM As AELMParametric In Me.ELMItems
            oELM.Rotate(PivotPoint, Radians)
        Next
        Me.RotationAngle = Me.RotationAngle + Radians
        Me.LengthReferenceLine.Rotate(PivotPoint, Radians)
        Me.ThicknessReferenceLine.Rotate(PivotPoint, Radians)
        Me.VirtualLengthReferenceLine.Rotate(PivotPoint, Radians)
        ' Derived properties are rebuilt after all parts have moved, because they are read from
        ' the children's new positions.
        Me.RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Moves every child and the reference lines by the offset from ReferencePoint to
    ''' DestinationPoint; equal points are a no-op.
    ''' </summary>
    Public Overrides Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD)
        If MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then Exit Sub
        For Each oELM As AELMParametric In Me.ELMItems
            oELM.Translate(ReferencePoint, DestinationPoint)
        Next
        Me.LengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.ThicknessReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.VirtualLengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub
    ''' <summary>
    ''' Unlike Rotate and Translate there is no early exit, so derived properties are always
    ''' recalculated; FlipHorizontally below follows the same pattern.
    ''' </summary>
    Public Overrides Sub FlipVertically(ByVal ReferencePoint As PointD)
        For Each oELM As AELMParametric In Me.ELMItems
            oELM.FlipVertically(ReferencePoint)
        Next
        Me.LengthReferenceLine.FlipVertically(ReferencePoint)
        Me.ThicknessReferenceLine.FlipVertically(ReferencePoint)
        Me.VirtualLengthReferenceLine.FlipVertically(ReferencePoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub
    Public Overrides Sub FlipHorizontally(ByVal ReferencePoint As PointD)
        For Each oELM As AELMParametric In Me.ELMItems
            oELM.FlipHorizontally(ReferencePoint)
        Next
        Me.LengthReferenceLine.FlipHorizontally(ReferencePoint)
        Me.ThicknessReferenceLine.FlipHorizontally(ReferencePoint)
        Me.VirtualLengthReferenceLine.FlipHorizontally(ReferencePoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Appends using the current last item as reference, or with no reference when the chain is
    ''' empty, in which case the item is only rotated and added.
    ''' </summary>
    Public Function AddStandardELMItem(ByVal SourceELM As AELMParametric) As Boolean
        Dim oBaseELM As AELMParametric = Nothing
        If Me.ELMItems.Count > 0 Then
            oBaseELM = Me.ELMItems(Me.ELMItems.Count - 1)
        End If
        Return Me.AddStandardELMItem(SourceELM, oBaseELM)
    End Function

    ''' <summary>
    ''' Limits the join to the source's base starting items and the reference's base ending items,
    ''' so the new item's start is attached to the reference's end.
    ''' </summary>
    Public Function AddStandardELMItem(ByVal SourceELM As AELMParametric, ByVal ReferenceELM As AELMParametric) As Boolean
        If Not IsNothing(ReferenceELM) Then
            Return Me.AddELMItem(SourceELM, SourceELM.GetBaseStartingItems, ReferenceELM, ReferenceELM.GetBaseEndingItems)
        Else
            Return Me.AddELMItem(SourceELM, SourceELM.GetBaseStartingItems, Nothing, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Free join to the last item: any unused point of the new item may pair with any unused point
    ''' of that item when their keys match.
    ''' </summary>
    Public Function AddELMItem(ByVal oELMItem As AELMParametric) As Boolean
        Dim oBaseELM As AELMParametric = Nothing
        If Me.ELMItems.Count > 0 Then
            oBaseELM = Me.ELMItems(Me.ELMItems.Count - 1)
        End If
        Return Me.AddELMItem(oELMItem, oBaseELM)
    End Function

    Public Function AddELMItem(ByVal oELMItem As AELMParametric, ByVal oRefELM As AELMParametric) As Boolean
        Return Me.AddELMItem(oELMItem, Nothing, oRefELM, Nothing)
    End Function

    ''' <summary>
    ''' Returns True once the item has been added and False when oELMItem is Nothing or no pair of
    ''' points with equal keys exists, in which case the item is not added at all.
    ''' </summary>
    Public Function AddELMItem(ByVal oELMItem As AELMParametric, ByVal oSubELMItems As List(Of AELMParametric), ByVal oRefELM As AELMParametric, ByVal oSubRefELMs As List(Of AELMParametric)) As Boolean
        ' oSourceELM, oSourceSubELMItem(s) and oReferenceELM, oReferenceSubELM
        ' of those the following combinations are possible
        ' oSourceELM and oSourceSubELMItem
        ' oSourceELM and (oReferenceELM and oReferenceSubELM)

        Dim oSourceELM As AELMParametric = oELMItem
        Dim oReferenceELM As AELMParametric = oRefELM

        If Not IsNothing(oSourceELM) Then

            If Not IsNothing(oReferenceELM) Then

                Dim oFreeConPoints As List(Of KeyValuePair(Of String, PointD))

                oFreeConPoints = New List(Of KeyValuePair(Of String, PointD))
                ' Candidate attachment points on the new item: its own unused connection points.
                For Each oIndex As KeyValuePair(Of String, PointD) In oSourceELM.GetAllUnusedConnectionPoints
                    oFreeConPoints.Add(oIndex)
                Next

                ' When sub-items are given, the candidates become the sub-items' unused points
                ' that coincide within 0.001 with one of the item's unused points, so each
                ' candidate carries the sub-item's key.
                If Not IsNothing(oSubELMItems) AndAlso oSubELMItems.Count > 0 Then
                    Dim oFreeConnectionPoints As List(Of KeyValuePair(Of String, PointD))
                    Dim oAllConPoints As List(Of KeyValuePair(Of String, PointD))
                    Dim oSubELM As AELMParametric
                    oFreeConnectionPoints = New List(Of KeyValuePair(Of String, PointD))
                    oAllConPoints = New List(Of KeyValuePair(Of String, PointD))
                    For Each oSubELM In oSubELMItems
                        oAllConPoints.AddRange(oSubELM.GetAllUnusedConnectionPoints)
                    Next
                    For Each oIndex As KeyValuePair(Of String, PointD) In oAllConPoints
                        For Each oIndex1 As KeyValuePair(Of String, PointD) In oFreeConPoints
                            If Math.Abs(oIndex.Value.X - oIndex1.Value.X) < 0.001 And Math.Abs(oIndex.Value.Y - oIndex1.Value.Y) < 0.001 Then
                                oFreeConnectionPoints.Add(oIndex)
                            End If
                        Next
                    Next
                    oFreeConPoints = oFreeConnectionPoints
                End If

                ' Tries candidates from last to first; the first source point whose key equals a
                ' reference point's key wins, and later candidates are never examined.
                For iCount As Integer = oFreeConPoints.Count - 1 To 0 Step -1
                    Dim oFreeConPoint As KeyValuePair(Of String, PointD)
                    Dim oTempList As List(Of KeyValuePair(Of String, PointD))
                    Dim oTempFreeConPoints As List(Of KeyValuePair(Of String, PointD))
                    oFreeConPoint = oFreeConPoints.Item(iCount)

                    ' The reference's unused points are recomputed for every source candidate,
                    ' then narrowed by its sub-items in the same way as on the source side.
                    oTempFreeConPoints = oReferenceELM.GetAllUnusedConnectionPoints

                    If Not IsNothing(oSubRefELMs) AndAlso oSubRefELMs.Count > 0 Then
                        Dim oFreeConnectionPoints As List(Of KeyValuePair(Of String, PointD))
                        Dim oAllConPoints As List(Of KeyValuePair(Of String, PointD))
                        Dim oSubELM As AELMParametric
                        oFreeConnectionPoints = New List(Of KeyValuePair(Of String, PointD))
                        oAllConPoints = New List(Of KeyValuePair(Of String, PointD))
                        For Each oSubELM In oSubRefELMs
                            oAllConPoints.AddRange(oSubELM.GetAllUnusedConnectionPoints)
                        Next
                        For Each oIndex As KeyValuePair(Of String, PointD) In oAllConPoints
                            For Each oIndex1 As KeyValuePair(Of String, PointD) In oTempFreeConPoints
                                If Math.Abs(oIndex.Value.X - oIndex1.Value.X) < 0.001 And Math.Abs(oIndex.Value.Y - oIndex1.Value.Y) < 0.001 Then
                                    oFreeConnectionPoints.Add(oIndex)
                                End If
                            Next
                        Next
                        oTempFreeConPoints = oFreeConnectionPoints
                    End If

                    ' Reference points are also scanned from last to first, so when several share
                    ' a key the one latest in the list is used.
                    For iCount1 As Integer = oTempFreeConPoints.Count - 1 To 0 Step -1
                        Dim oTempFreeConPoint As KeyValuePair(Of String, PointD)
                        oTempFreeConPoint = oTempFreeConPoints.Item(iCount1)
                        If oFreeConPoint.Key = oTempFreeConPoint.Key Then
                            ' Translation first puts the matched source point exactly on the
                            ' reference point, for example source (5,0) onto reference (10,2)
                            ' shifts the item by (5,2); the rotation then pivots about that shared
                            ' point so the joint stays in place.
                            oSourceELM.Translate(oFreeConPoint.Value, oTempFreeConPoint.Value)
                            ' Rotate by base relative rotation angle
                            oSourceELM.Rotate(oTempFreeConPoint.Value, Me.RelativeRotationalAngle)
                            ' The parent link is set only after placement, and the chain's
                            ' properties are rebuilt to include the new item.
                            oSourceELM.ParentELMParametric = Me
                            Me.oELMItems.Add(oSourceELM)
                            Me.RecalcuatePropertiesFromComponents()
                            Return True
                        End If
                    Next
                Next
            Else
                ' oSourceELM only
                oSourceELM.Rotate(Me.RelativeRotationalAngle)
                ' With no reference the item keeps its position and is only turned by
                ' RelativeRotationalAngle, using the Rotate overload without a pivot.
                oSourceELM.ParentELMParametric = Me
                Me.oELMItems.Add(oSourceELM)
                Me.RecalcuatePropertiesFromComponents()
                Return True
            End If
        End If
        ' Reached only for a Nothing item or when no matching keys were found.
        Return False
    End Function

    ''' <summary>
    ''' Builds one LayerContainer named "ELM Border" holding black lines through points taken from
    ''' the first and last items; the returned list is empty if the chain is not valid for drawing.
    ''' </summary>
    Public Function DrawBorder() As ArrayList
        Dim oArrList As New ArrayList
        If Me.ValidForDrawing Then
            Dim oParentLayer As New Controls.RenderControl.Primes.LayerContainer("ELM Border")
            Dim oPoints As New List(Of PointD)
            Dim oConnectionPoints As List(Of KeyValuePair(Of String, PointD))
            oConnectionPoints = Me.GetAllUnusedConnectionPoints
            Dim oStartPoint As New PointD(Me.StartX, Me.StartY)
            Dim oELM As AELMParametric
            For Each oELM In Me.ELMItems

                ' Resolves to the item's position in the chain, used to tell the first and last
                ' items apart; items in between add no points.
                Dim iELMindex As Integer = Me.ELMItems.IndexOf(Me.ELMItems.Item(Me.ELMItems.IndexOf(oELM)))
                If iELMindex = 0 Then
                    'First ELM in the chain
                    oPoints.Add(New PointD(oELM.StartX, oELM.StartY))
                ElseIf iELMindex = Me.ELMItems.Count - 1 Then
                    'Last ELM in the chain
                    oPoints.Add(New PointD(oELM.StartX, oELM.StartY))
                    ' The last item's end is its start plus the vector of its LengthReferenceLine,
                    ' for example start (4,1) with a line from (0,0) to (3,0) gives (7,1).
                    oPoints.Add(New PointD(oELM.StartX + (oELM.LengthReferenceLine.EndPoint.X - oELM.LengthReferenceLine.StartPoint.X), oELM.StartY + (oELM.LengthReferenceLine.EndPoint.Y - oELM.LengthReferenceLine.StartPoint.Y)))
                End If
            Next

            ' Lines join consecutive points, so n points give n-1 segments; a single point draws
            ' nothing.
            If oPoints.Count > 1 Then
                For iCount As Integer = 1 To oPoints.Count - 1
                    oParentLayer.AddPrime(New Controls.RenderControl.Primes.DrawLine(oPoints.Item(iCount - 1).X, oPoints.Item(iCount - 1).Y, oPoints.Item(iCount).X, oPoints.Item(iCount).Y, 0, System.Drawing.Color.Black, 0))
                Next
            End If
            oArrList.Add(oParentLayer)
        End If
        Return oArrList
    End Function

    ''' <summary>
    ''' Scales every item by SourceLength divided by the current total and then re-joins them in
    ''' their original order.
    ''' </summary>
    Public Sub SetLength(ByVal SourceLength As Double)
        ' The snapshot is needed because the live list is cleared and rebuilt while iterating.
        Dim oTempItems As New List(Of AELMParametric)(Me.ELMItems)
        ' Total before scaling, for example items of 2 and 3 with target 10 give a factor of 2 and
        ' lengths 4 and 6.
        Dim dRunningLength As Double = Me.Length
        Dim dMinElasticRatio As Object = Single.MaxValue
        Dim dMaxElasticRatio As Object = Single.MinValue

        For Each oELM As AELMParametric In oTempItems
            If oELM.ElasticityMultiplyer < dMinElasticRatio Then
                dMinElasticRatio = oELM.ElasticityMultiplyer
            End If
            If oELM.ElasticityMultiplyer > dMaxElasticRatio Then
                dMaxElasticRatio = oELM.ElasticityMultiplyer
            End If
        Next
        Me.oELMItems.Clear()
        ' Items keep their current orientation when they are joined again.
        Dim dSavedAngle As Double = dRelativeRotationalAngle
        ' With the angle at zero, the rotation step inside AddELMItem turns items by nothing
        ' during the re-join.
        dRelativeRotationalAngle = 0
        For Each oELM As AELMParametric In oTempItems
            ' A zero total skips scaling, which avoids dividing by zero; the items are still
            ' re-joined.
            If dRunningLength > 0 Then oELM.Length = oELM.Length * SourceLength / dRunningLength
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                Case ELMParametricTypes.Dynamic
                    Dim oCurrDelm As DynamicELMParametric = DirectCast(oELM, DynamicELMParametric)
                Case ELMParametricTypes.ELMChain
            End Select
            ' Each item is re-joined to the previously re-added one; if no keys match, it is
            ' appended unmoved so no item is lost.
            If Not Me.AddELMItem(oELM) Then
                oELM.ParentELMParametric = Me
                Me.oELMItems.Add(oELM)
            End If
        Next
        ' The backing field is restored directly, bypassing the property so no change notification
        ' is raised.
        dRelativeRotationalAngle = dSavedAngle
        Me.RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Only empties the list; it neither disposes the items nor recalculates the chain's
    ''' properties.
    ''' </summary>
    Public Sub Clear()
        oELMItems.Clear()
    End Sub
    ''' <summary>
    ''' Deep copy: each child, starting item and ending item is rebuilt through the copy constructor
    ''' of its ELMType, so the copy shares no item objects with the source.
    ''' </summary>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As ELMChainParametric)
        MyBase.CopyFromExisting(SourceObject)
        ' Clearing first makes repeated copies replace the items instead of appending to them;
        ' items whose ELMType matches none of the three cases are not copied.
        Me.oELMItems.Clear()
        For Each oELM As AELMParametric In SourceObject.ELMItems
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    Me.oELMItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    Me.oELMItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    Me.oELMItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        ' Starting and ending items are cleared after the base copy and then filled with fresh
        ' copies of the source's items.
        Me.StartingItems.Clear()
        For Each oELM As AELMParametric In SourceObject.StartingItems
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    Me.StartingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    Me.StartingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    Me.StartingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        Me.EndingItems.Clear()
        For Each oELM As AELMParametric In SourceObject.EndingItems
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    Me.EndingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    Me.EndingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    Me.EndingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        ' Set through the property, so a change notification is raised.
        Me.RelativeRotationalAngle = SourceObject.RelativeRotationalAngle
    End Sub
#End Region 'Methods

End Class 'ELMChainParametric
