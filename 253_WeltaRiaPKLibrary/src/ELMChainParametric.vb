' Groups parametric items into an ordered chain that acts as one item. Drawing, validity, length,
' components and connection points are gathered from each item in list order, and rotate,
' translate and flip are passed on to each item. New items are joined through AddELMItem: each one
' is moved so that one of its connection points meets a free point with the same key on a
' reference item (by default the current last item), then turned by RelativeRotationalAngle.
' SetLength scales every item in proportion and rebuilds the chain through that same joining path.
' Changes to item geometry also move the chain's own reference lines and end with
' RecalcuatePropertiesFromComponents, once every item has been updated.
Imports System.Collections.ObjectModel
Imports DorroTo.RenderControl.Primes

Public Class ELMChainParametric
    Inherits AELMParametric

#Region "Private Members"

    ''' <summary>
    ''' Items in chain order. The last entry is the default join target for the next item, and it
    ''' supplies the far end of the border. Outside callers only see it through the read-only
    ''' ELMItems view.
    ''' </summary>
    Private oELMItems As New List(Of AELMParametric)
    ''' <summary>
    ''' Angle in radians applied to every item as it is joined. SetLength sets it to zero for a
    ''' while so that rebuilt items are not turned a second time.
    ''' </summary>
    Private dRelativeRotationalAngle As Double
    Private dStartingItemBorderAngle As Double
    Private dEndingItemBorderAngle As Double

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The base is disposed first, then every owned item, and the list is emptied so that the
    ''' disposed items can't be reached again through ELMItems.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        For Each oELM As AELMParametric In oELMItems
            oELM.Dispose()
        Next
        oELMItems.Clear()
    End Sub

    ''' <summary>
    ''' Deep copy: the chain is built empty, then CopyFromExisting clones each item of the source,
    ''' so the two chains share no item objects.
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As ELMChainParametric)
        Me.New()
        CopyFromExisting(SourceELMParametric)
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the ELM Items in this chain
    ''' </summary>
    Public ReadOnly Property ELMItems() As ReadOnlyCollection(Of AELMParametric)
        Get
            ' AsReadOnly wraps the live list without copying it, so the view reflects later adds.
            ' Callers can't add through it and must go through AddELMItem so that joining and
            ' parent links happen.
            Return oELMItems.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the first ELM Item in this chain or null of there are no items
    ''' </summary>
    Public ReadOnly Property FirstELMItem() As AELMParametric
        Get
            ' An empty chain gives Nothing instead of throwing, so callers must check before using
            ' the item.
            If ELMItems.Count > 0 Then
                Return ELMItems(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the last ELM Item in this chain or null of there are no items
    ''' </summary>
    Public ReadOnly Property LastELMItem() As AELMParametric
        Get
            If ELMItems.Count > 0 Then
                Return ELMItems.Item(ELMItems.Count - 1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the Relative Rotational Angle between ELM Items in this chain
    ''' </summary>
    Public Property RelativeRotationalAngle() As Double
        Get
            Return dRelativeRotationalAngle
        End Get
        Set(ByVal value As Double)
            ' Only items added after this change are turned by the new angle. Items already in the
            ' chain keep their placement.
            dRelativeRotationalAngle = value
            OnPropertyChanged("RelativeRotationalAngle")
        End Set
    End Property

#End Region

#Region "Overridable Properties"

    Public Overrides ReadOnly Property ELMType() As ELMParametricTypes
        Get
            Return ELMParametricTypes.ELMChain
        End Get
    End Property

    Public Overrides Property Components() As System.Collections.Generic.List(Of IComponent)
        Get
            ' A new flattened list is built on each read, in chain order. Changing the returned
            ' list doesn't change any item.
            Dim oICList As New List(Of IComponent)
            For Each ELMItem As AELMParametric In ELMItems
                oICList.AddRange(ELMItem.Components)
            Next
            Return oICList
        End Get
        Set(value As System.Collections.Generic.List(Of IComponent))
            ' Components always come from the items. Assigning them throws, whatever the value.
            Throw New Exception("Cannot Set Components Explicitly for ELM Chains")
        End Set
    End Property

    Public Overrides Property Length As Double
        Get
            ' Establish Original Chain Length
            Dim dTotalLength As Double = 0
            ' The sum of item lengths. An empty chain gives 0, and SetLength then leaves the item
            ' lengths alone.
            For Each ELMItem As AELMParametric In ELMItems
                dTotalLength += ELMItem.Length
            Next
            Return dTotalLength
        End Get
        Set(value As Double)
            'Set the Length so that all of the individual ELM Items are scaled to the appropriate amounts so that they sum up to the supplied amount
            SetLength(value)
        End Set
    End Property

#End Region

#Region "Overridable Functions"

    ''' <summary>
    ''' Retrieves a boolean value indicating if the current ELM Chain is defined in a valid manner for successful drawing or use
    ''' </summary>
    Public Overrides Function ValidForDrawing() As Boolean
        ' Valid only if every item is valid. An empty chain is valid, which lets DrawMeLayers go
        ' on with only the dimension reports.
        For Each oELM As AELMParametric In ELMItems
            If Not oELM.ValidForDrawing() Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns a Collection of Layer Containers with the populated primes for that layer
    ''' </summary>
    ''' <param name="oALLayers">Reference to the Layers added for this drawing</param>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        'Initialize the List of layers
        Dim oALDrawing As New ArrayList
        'Make sure this ELM is valid for drawing
        If Not ValidForDrawing() Then Return oALDrawing

        ' Each item's layer containers are appended in chain order, and the same oALLayers
        ' reference is handed to every item. The dimension reports are added after all items.
        For Each oELM As AELMParametric In ELMItems
            For Each oALObject As Object In oELM.DrawMeLayers(oALLayers)
                oALDrawing.Add(oALObject)
            Next
        Next

        'Add the Dimension Reports
        oALDrawing.AddRange(DrawDimensionReports(DimensionReportingSettings))

        Return oALDrawing
    End Function

    ''' <summary>
    ''' Plain concatenation. Where two joined items share a point, that point appears once for each
    ''' item, which GetAllUnusedConnectionPoints relies on.
    ''' </summary>
    Public Overrides Function GetAllConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oICPs As New List(Of KeyValuePair(Of String, PointD))
        For Each ELMItem As AELMParametric In ELMItems
            oICPs.AddRange(ELMItem.GetAllConnectionPoints())
        Next
        Return oICPs
    End Function

    Public Overrides Function GetAllUnusedConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        'Initialize a new Dict containing points in the current ELM that are duplicates on the other end of the chain
        Dim oICPs As New List(Of KeyValuePair(Of String, PointD))
        If ELMItems.Count > 1 Then
            'If this is a chain of more than one ELM, determine a list of points that are duplicate (only one of those duplicate points is represented in the list, the other one is not represented in the dictionary) 
            'and thus is used
            Dim oDuplicatePointKeys As New Dictionary(Of PointD, String)
            ' Both lists come from separate calls. FWI and RVI index the same order, so FWI <> RVI
            ' skips comparing a point with itself.
            Dim oICPs_FW As List(Of KeyValuePair(Of String, PointD)) = GetAllConnectionPoints()
            Dim oICPs_RV As List(Of KeyValuePair(Of String, PointD)) = GetAllConnectionPoints()
            For FWI As Integer = 0 To oICPs_FW.Count - 1
                'Loop through the list of points and mark duplicate points that are represented in the dictionary of duplicate points
                For RVI As Integer = 0 To oICPs_RV.Count - 1
                    Dim oKVPair_FW As KeyValuePair(Of String, PointD) = oICPs_FW.Item(FWI)
                    Dim oKVPair_RV As KeyValuePair(Of String, PointD) = oICPs_RV.Item(RVI)
                    'This is a duplicate if the indexes are different and the two points are equivalent
                    If FWI <> RVI And (Math.Abs(oKVPair_FW.Value.X - oKVPair_RV.Value.X) < 0.001) And (Math.Abs(oKVPair_FW.Value.Y - oKVPair_RV.Value.Y) < 0.001) Then
                        If Not oDuplicatePointKeys.ContainsKey(oKVPair_FW.Value) Then
                            'Add key for this point
                            oDuplicatePointKeys.Add(oKVPair_FW.Value, oKVPair_FW.Key)
                            ' Only the first match for a point is needed. If the value is already
                            ' a key, the inner loop goes on, but it adds nothing more.
                            Exit For
                        End If
                    End If
                Next
            Next
            'Loop through all Potential Unused Connection Points and add them to the list of unused connection points if they were not contained in the list of duplicate points
            For Each oKVPair In GetAllConnectionPoints()
                ' The filter tests exact PointD keys through the dictionary's equality, not the
                ' 0.001 tolerance. For example, if two items each give (5,0), both entries are
                ' keyed (5,0) and both are left out.
                If Not oDuplicatePointKeys.ContainsKey(oKVPair.Value) Then
                    oICPs.Add(oKVPair)
                End If
            Next

        Else
            'Return All Connection Points for the single ELM
            oICPs.AddRange(GetAllConnectionPoints())
        End If
        Return oICPs
    End Function

    Public Overrides Sub Rotate(PivotPoint As PointD, Radians As Double)
        ' A zero angle returns at once, so RotationAngle and the reference lines are left
        ' untouched.
        If SharedLibrary.MathHelpers.AngleIsZero(Radians, True) Then Exit Sub
        For Each oELM As AELMParametric In ELMItems
            oELM.Rotate(PivotPoint, Radians)
        Next
        ' The chain keeps its own total rotation as well as turning its items.
        ' RecalcuatePropertiesFromComponents runs only after the items and all three reference
        ' lines have moved.
        RotationAngle += Radians
        LengthReferenceLine.Rotate(PivotPoint, Radians)
        ThicknessReferenceLine.Rotate(PivotPoint, Radians)
        VirtualLengthReferenceLine.Rotate(PivotPoint, Radians)
        RecalcuatePropertiesFromComponents()
    End Sub

    Public Overrides Sub Translate(ReferencePoint As PointD, DestinationPoint As PointD)
        ' Equal points mean no move, so nothing is changed or recalculated.
        If SharedLibrary.MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then Exit Sub
        For Each oELM As AELMParametric In ELMItems
            oELM.Translate(ReferencePoint, DestinationPoint)
        Next
        LengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        ThicknessReferenceLine.Translate(ReferencePoint, DestinationPoint)
        VirtualLengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' There is no early exit here. Every item and reference line is mirrored about ReferencePoint,
    ''' and then properties are recalculated.
    ''' </summary>
    Public Overrides Sub FlipVertically(ReferencePoint As PointD)
        For Each oELM As AELMParametric In ELMItems
            oELM.FlipVertically(ReferencePoint)
        Next
        LengthReferenceLine.FlipVertically(ReferencePoint)
        ThicknessReferenceLine.FlipVertically(ReferencePoint)
        VirtualLengthReferenceLine.FlipVertically(ReferencePoint)
        RecalcuatePropertiesFromComponents()
    End Sub

    Public Overrides Sub FlipHorizontally(ReferencePoint As PointD)
        For Each oELM As AELMParametric In ELMItems
            oELM.FlipHorizontally(ReferencePoint)
        Next
        LengthReferenceLine.FlipHorizontally(ReferencePoint)
        ThicknessReferenceLine.FlipHorizontally(ReferencePoint)
        VirtualLengthReferenceLine.FlipHorizontally(ReferencePoint)
        RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' The reference defaults to the last item, so a standard item is added to the end of the
    ''' chain. With an empty chain it is placed without being joined.
    ''' </summary>
    Public Function AddStandardELMItem(ByVal SourceELM As AELMParametric) As Boolean
        Dim oRefELMItem As AELMParametric = Nothing
        If ELMItems.Count > 0 Then oRefELMItem = ELMItems.Item(ELMItems.Count - 1)
        Return AddStandardELMItem(SourceELM, oRefELMItem)
    End Function

    Public Function AddStandardELMItem(ByVal SourceELM As AELMParametric, ByVal ReferenceELM As AELMParametric) As Boolean
        If Not IsNothing(ReferenceELM) Then
            ' The source's base starting items and the reference's base ending items narrow the
            ' join to connection points that coincide with those parts, instead of any free point.
            Return AddELMItem(SourceELM, SourceELM.GetBaseStartingItems, ReferenceELM, ReferenceELM.GetBaseEndingItems)
        Else
            Return AddELMItem(SourceELM, SourceELM.GetBaseStartingItems, Nothing, Nothing)
        End If
    End Function

    Public Function AddELMItem(ByVal oELMItem As AELMParametric) As Boolean
        Dim oRefELMItem As AELMParametric = Nothing
        ' Same default as above: join to the last item, or place freely when the chain is empty.
        If ELMItems.Count > 0 Then oRefELMItem = ELMItems.Item(ELMItems.Count - 1)
        Return AddELMItem(oELMItem, oRefELMItem)
    End Function
    Public Function AddELMItem(ByVal oELMItem As AELMParametric, ByVal oRefELM As AELMParametric) As Boolean
        ' With no sub-item lists, any free connection point on either item may take part in the
        ' match.
        Return AddELMItem(oELMItem, Nothing, oRefELM, Nothing)
    End Function
    Public Function AddELMItem(ByVal oELMItem As AELMParametric, ByVal oSubELMItems As List(Of AELMParametric), ByVal oRefELM As AELMParametric, ByVal oSubRefELMs As List(Of AELMParametric)) As Boolean
        Dim oSourceELM As AELMParametric = oELMItem
        Dim oTargetELM As AELMParametric = oRefELM
        ' A Nothing item is never added, and the result is False.
        If Not IsNothing(oSourceELM) Then
            If Not IsNothing(oTargetELM) Then
                Dim oRefPointList As New List(Of KeyValuePair(Of String, PointD))
                For Each oSourcePoint As KeyValuePair(Of String, PointD) In oSourceELM.GetAllUnusedConnectionPoints()
                    oRefPointList.Add(oSourcePoint)
                Next
                'Acount for sub ELMs to the source ELM
                If Not IsNothing(oSubELMItems) Then
                    ' An empty sub-list is treated as Nothing. Otherwise the candidates become the
                    ' sub-items' free points that lie within 0.001 of a free point on the source,
                    ' and they keep the sub-item's key.
                    If oSubELMItems.Count > 0 Then
                        Dim oTempRefPointList As New List(Of KeyValuePair(Of String, PointD))
                        Dim oTempAdditionalPointList As New List(Of KeyValuePair(Of String, PointD))
                        For Each oSubELMItem As AELMParametric In oSubELMItems
                            oTempAdditionalPointList.AddRange(oSubELMItem.GetAllUnusedConnectionPoints)
                        Next
                        For Each oAdditionalPoint As KeyValuePair(Of String, PointD) In oTempAdditionalPointList
                            For Each oSourcePoint As KeyValuePair(Of String, PointD) In oRefPointList
                                If (Math.Abs(oAdditionalPoint.Value.X - oSourcePoint.Value.X)) < 0.001 And (Math.Abs(oAdditionalPoint.Value.Y - oSourcePoint.Value.Y)) < 0.001 Then
                                    oTempRefPointList.Add(oAdditionalPoint)
                                End If
                            Next
                        Next
                        oRefPointList = oTempRefPointList
                    End If
                End If

                ' Both loops run from last to first, so later points are tried first. Example:
                ' source [S,E] and target [S,E] test source E against target E first, so E meets
                ' E.
                For SRI As Integer = oRefPointList.Count - 1 To 0 Step -1
                    Dim oSourceRefPoint As KeyValuePair(Of String, PointD) = oRefPointList.Item(SRI)
                    ' The target's free points are fetched again for each source point, and they
                    ' are narrowed by oSubRefELMs in the same way as the source list.
                    Dim oTargetPointList As List(Of KeyValuePair(Of String, PointD)) = oTargetELM.GetAllUnusedConnectionPoints()
                    'Account for sub ELMs to the target ELM

                    If Not IsNothing(oSubRefELMs) Then
                        If oSubRefELMs.Count > 0 Then
                            Dim oTempTargetPointList As New List(Of KeyValuePair(Of String, PointD))
                            Dim oTempAdditionalPointList As New List(Of KeyValuePair(Of String, PointD))
                            For Each oSubRefELMItem As AELMParametric In oSubRefELMs
                                oTempAdditionalPointList.AddRange(oSubRefELMItem.GetAllUnusedConnectionPoints)
                            Next
                            For Each oAdditionalPoint As KeyValuePair(Of String, PointD) In oTempAdditionalPointList
                                For Each oTargetPoint As KeyValuePair(Of String, PointD) In oTargetPointList
                                    If (Math.Abs(oAdditionalPoint.Value.X - oTargetPoint.Value.X)) < 0.001 And (Math.Abs(oAdditionalPoint.Value.Y - oTargetPoint.Value.Y)) < 0.001 Then
                                        oTempTargetPointList.Add(oAdditionalPoint)
                                    End If
                                Next
                            Next
                            oTargetPointList = oTempTargetPointList
                        End If
                    End If
                    For TRI As Integer = oTargetPointList.Count - 1 To 0 Step -1
                        Dim oTargetRefPoint As KeyValuePair(Of String, PointD) = oTargetPointList.Item(TRI)
                        ' Points are paired by key string alone. Position matters only in the
                        ' sub-item narrowing above.
                        If oSourceRefPoint.Key = oTargetRefPoint.Key Then

                            ' The source is moved first so that its matched point lands on the
                            ' target point. It is then turned about that shared point, which keeps
                            ' the joint fixed.
                            oSourceELM.Translate(oSourceRefPoint.Value, oTargetRefPoint.Value)
                            oSourceELM.Rotate(oTargetRefPoint.Value, Me.RelativeRotationalAngle)
                            oSourceELM.ParentELMParametric = Me
                            oELMItems.Add(oSourceELM)
                            RecalcuatePropertiesFromComponents()
                            Return True
                        End If
                    Next
                Next
            Else
                ' With no reference item, the source stays where it is and only turns by the
                ' relative angle about a pivot the one-argument Rotate picks.
                oSourceELM.Rotate(Me.RelativeRotationalAngle)
                oSourceELM.ParentELMParametric = Me
                oELMItems.Add(oSourceELM)
                RecalcuatePropertiesFromComponents()
                Return True
            End If
        End If
        ' Also reached when no key matches. The item is then neither moved nor added, which
        ' SetLength handles with its own fallback.
        Return False
    End Function

    Public Function DrawBorder() As ArrayList
        Dim oALDrawing As New ArrayList
        If ValidForDrawing() Then
            ' The layer is returned even when it has no lines. An invalid chain gives an empty
            ' list.
            Dim oBorderLayer As New LayerContainer("ELM Border")
            Dim oLeftBorder As New List(Of PointD)
            Dim oRightBorder As New List(Of PointD)
            For Each ELMItem As AELMParametric In ELMItems
                Dim iIndex As Integer = ELMItems.IndexOf(ELMItem)
                ' Only the first item (its start) and the last item (its start plus its length
                ' reference line vector) add points. Example: last start (10,0) and line
                ' (0,0)-(5,0) give (15,0).
                If iIndex = 0 Then
                    oLeftBorder.Add(New PointD(ELMItem.StartX, ELMItem.StartY))
                ElseIf iIndex = ELMItems.Count - 1 Then
                    oLeftBorder.Add(New PointD(ELMItem.StartX + (ELMItem.LengthReferenceLine.EndPoint.X - ELMItem.LengthReferenceLine.StartPoint.X), ELMItem.StartY + (ELMItem.LengthReferenceLine.EndPoint.Y - ELMItem.LengthReferenceLine.StartPoint.Y)))
                End If
            Next
            ' A single item gives one point and so no line. Two or more items give one line from
            ' the chain start to the chain end.
            If oLeftBorder.Count > 1 Then
                For I As Integer = 1 To oLeftBorder.Count - 1
                    oBorderLayer.AddPrime(New DrawLine(oLeftBorder.Item(I - 1).X, oLeftBorder.Item(I - 1).Y, oLeftBorder.Item(I).X, oLeftBorder.Item(I).Y, 0, System.Drawing.Color.Black, 0))
                Next
            End If
            oALDrawing.Add(oBorderLayer)
        End If
        Return oALDrawing
    End Function

    ''' <summary>
    ''' Sets the length of this ELM Chain to the given length
    ''' </summary>
    ''' <param name="SourceLength">New Length of the ELM Chain</param>
    Public Sub SetLength(ByVal SourceLength As Double)
        ' The items are saved before the list is cleared, because the loop below rebuilds
        ' oELMItems from scratch.
        Dim oSavedList As New List(Of AELMParametric)(ELMItems)
        Dim dOriginalLength As Double = Me.Length
        oELMItems.Clear()
        ' Items keep their current orientation when they are joined again.
        Dim dSavedAngle As Double = dRelativeRotationalAngle
        dRelativeRotationalAngle = 0

        For Each ELM As AELMParametric In oSavedList
            ' Each item is scaled in proportion. For example, lengths 2 and 3 (total 5) with a
            ' target of 10 become 4 and 6. A zero total leaves the lengths unchanged.
            If dOriginalLength > 0 Then ELM.Length = ELM.Length * SourceLength / dOriginalLength

            Select Case ELM.ELMType
                Case ELMParametricTypes.Dynamic
                    Dim oDynamic As DynamicELMParametric = CType(ELM, DynamicELMParametric)
                Case ELMParametricTypes.ELMChain

            End Select

            ' Each item is joined again to the item re-added just before it. If no connection key
            ' matches, it is kept in place at that position instead of being dropped.
            If Not AddELMItem(ELM) Then
                ELM.ParentELMParametric = Me
                oELMItems.Add(ELM)
            End If

        Next
        ' The saved angle is restored only after every item is back, so it affects later additions
        ' only.
        dRelativeRotationalAngle = dSavedAngle
        RecalcuatePropertiesFromComponents()

    End Sub

    ''' <summary>
    ''' Clears the items from the ELM
    ''' </summary>
    Public Sub Clear()
        ' Only the list is emptied. Items are neither disposed nor given a new parent, and
        ' properties are not recalculated.
        oELMItems.Clear()
    End Sub

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim SourceELMChain As ELMChainParametric = TryCast(SourceObject, ELMChainParametric)
        ' If the source is not a chain, only the base fields are copied, and the current items
        ' stay as they are.
        If IsNothing(SourceELMChain) Then Exit Sub
        oELMItems.Clear()
        For Each oELM As AELMParametric In SourceELMChain.ELMItems
            ' Each item is cloned through its own type's copy constructor. Items of any other
            ' ELMType are not copied. Clones keep the source positions and are not joined again.
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    oELMItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    oELMItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    oELMItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        ' The starting and ending lists are cloned in the same way, so this chain shares no
        ' objects with the source.
        StartingItems.Clear()
        For Each oELM As AELMParametric In SourceELMChain.StartingItems
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    StartingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    StartingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    StartingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        EndingItems.Clear()
        For Each oELM As AELMParametric In SourceELMChain.EndingItems
            Select Case oELM.ELMType
                Case ELMParametricTypes.Standard
                    EndingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                Case ELMParametricTypes.Dynamic
                    EndingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                Case ELMParametricTypes.ELMChain
                    EndingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
            End Select
        Next
        ' Set through the property, so a property change is raised for RelativeRotationalAngle.
        Me.RelativeRotationalAngle = SourceELMChain.RelativeRotationalAngle
    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' Returns an empty chain of the same type, which holds no items until it is filled.
        Return New ELMChainParametric
    End Function

#End Region

End Class
