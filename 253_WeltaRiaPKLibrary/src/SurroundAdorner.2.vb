#Region " Imports "

Imports WeltaRia.PKLibrary.PkLogs
Imports System.Drawing.Drawing2D
Imports WeltaRia.PKLibrary.PkGeometry
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Data
Imports WeltaRia.PKLibrary.PK1591.ADPParamteres

#End Region

''' <summary>
''' This adorner surrounds a rectangular shape with one SurroundEdge per side, then cuts the
''' joint where neighbouring edges meet.
''' </summary>
Friend Class SurroundAdorner : Inherits AADPAdorner

#Region "Properties"

    Private m_SurroundType As String
    Private m_EdgeList As List(Of SurroundEdge)

    Public Property SurroundType As String
        Get
            Return m_SurroundType
        End Get
        Set(ByVal value As String)
            m_SurroundType = value
        End Set
    End Property

    Public Property EdgeAdps() As List(Of SurroundEdge)
        Get
            ' The getter never returns Nothing; a list is created on first read, even after it
            ' was set to Nothing.
            If m_EdgeList Is Nothing Then
                m_EdgeList = New List(Of SurroundEdge)
            End If
            Return m_EdgeList
        End Get
        Set(ByVal value As List(Of SurroundEdge))
            m_EdgeList = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal adp As AAdvacnedDrawingParametric)
        MyBase.New(adp)
        ParentADP = adp
        EdgeAdps = New List(Of SurroundEdge)
        ' SetDefaultCalculationSpecs is overridable, so a derived class's defaults are applied
        ' here.
        CalculationSpecifications = New SurroundAdornerCalculationSpecification(Me)
        SetDefaultCalculationSpecs(CalculationSpecifications)
        AutoCalculateShape = False
        DrawingSettings.OverrideRegionFillColor = True
        SyncingEnabled = False
    End Sub

    Public Sub New(ByVal adp As AAdvacnedDrawingParametric, ByVal typeOfSurround As String)
        Me.New(adp)
        SurroundType = typeOfSurround
        DrawingSettings.LayerName = Me.SurroundType
        DrawingSettings.LayerDrawOrder = 1500
        ' This replaces the spec built by the one-argument constructor with a type-specific
        ' one, so the defaults must be applied again.
        CalculationSpecifications = New SurroundAdornerCalculationSpecification(Me, SurroundType)
        SetDefaultCalculationSpecs(CalculationSpecifications)
    End Sub

#End Region

#Region " Class Methods and Properties "

    Public Shadows Property CalculationSpecifications() As SurroundAdornerCalculationSpecification
        Get
            Return CType(MyBase.CalculationSpecifications, SurroundAdornerCalculationSpecification)
        End Get
        Set(ByVal value As SurroundAdornerCalculationSpecification)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            Return New ExtendedShapes() {ExtendedShapes.Rectangle}
        End Get
    End Property

#End Region

#Region "AAdvacnedDrawingParametric Methods"


    Public Overrides Function ValidForDrawing() As Boolean
        If Not CalculationSpecifications.SurroundDrawingEnabled Then Return False
        ' With no edges, for example when every face thickness is zero, nothing is drawn.
        If Me.EdgeAdps.Count <= 0 Then Return False
        If Not MyBase.ValidForDrawing() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The adorner draws nothing itself, only the layers of each edge, and it returns an empty
    ''' list when it is not valid for drawing.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oalReturnLayeres As New System.Collections.ArrayList
        If ValidForDrawing() Then
            Dim tempEdgeAdp As GeneralShapeParametric
            For Each tempEdgeAdp In EdgeAdps
                oalReturnLayeres.AddRange(tempEdgeAdp.DrawMeLayers(oALLayers))
            Next
        End If
        Return oalReturnLayeres
    End Function

    Protected Overridable Sub RecalculateOuterPerimeter()
        ' The outer perimeter is the adorned shape grown by the inverse of the offsets.
        SimpleCopyFromExisting(Me.AdorningADP.GenerateOffsetShape(CalculationSpecifications.Offsets.GenerateInverseOffsetSettings))
        RecalcuatePropertiesFromComponents()
    End Sub

    Public Overrides Sub Recalculate()
        RecalculateOuterPerimeter()
        ' Edges are cleared before the shape check, so an unsupported shape keeps no stale
        ' edges and then fails ValidForDrawing.
        EdgeAdps.Clear()
        If Not IsShapeSupported(Me.Shape) Then
            Me.Components.Clear()
            Exit Sub
        End If
        Dim Offsets As OffsetSettings
        For Each tempComp As IComponent In Me.Components
            Offsets = Nothing
            Select Case tempComp.ComponentLocation
                Case ComponentLocations.LeftSide
                    ' Each side keeps a strip as wide as its face thickness by offsetting the
                    ' opposite side inward by the rest of the width or height. For example,
                    ' width 1000 and thickness 50 trims 950, which leaves a 50 wide strip. A
                    ' thickness of zero or less gives no edge for that side.
                    If CalculationSpecifications.FaceThickness.LeftSideOffset > 0 Then Offsets = New OffsetSettings(0, Me.Width - CalculationSpecifications.FaceThickness.LeftSideOffset, 0, 0)
                Case ComponentLocations.RightSide
                    If CalculationSpecifications.FaceThickness.RightSideOffset > 0 Then Offsets = New OffsetSettings(Me.Width - CalculationSpecifications.FaceThickness.RightSideOffset, 0, 0, 0)
                Case ComponentLocations.Head
                    If CalculationSpecifications.FaceThickness.TopOffset > 0 Then Offsets = New OffsetSettings(0, 0, 0, Me.Height - CalculationSpecifications.FaceThickness.TopOffset)
                Case ComponentLocations.Sill
                    If CalculationSpecifications.FaceThickness.BottomOffset > 0 Then Offsets = New OffsetSettings(0, 0, Me.Height - CalculationSpecifications.FaceThickness.BottomOffset, 0)
                Case Else
                    ' Only the four rectangle sides can become surround edges, and any other
                    ' component location throws.
                    Throw New NotImplementedException(String.Format("Unable to create a surround edge from component. " & _
                                                                    "Component Location {0} is not supported for a surround.", tempComp.ComponentLocation.ToString))
            End Select

            If Offsets IsNot Nothing Then
                Dim tempShape As AAdvacnedDrawingParametric = GenerateOffsetShape(Offsets)
                If Not tempShape.InvalidOffsettedShape Then
                    'Sometimes an above offset cannot be calculated because it generates an invalid shape. 
                    'In that case we ignore it and since the componwent has a simple copy from existing
                    'it will render without the edge conditions
                    Dim SurroundEdgeAdp As New SurroundEdge(Me, tempComp.ComponentLocation)
                    ' The new edge's own components are cleared first, so only the offset
                    ' shape's components remain.
                    SurroundEdgeAdp.Components.Clear()
                    SurroundEdgeAdp.SimpleCopyFromExisting(tempShape, False)
                    SurroundEdgeAdp.RecalcuatePropertiesFromComponents()
                    EdgeAdps.Add(SurroundEdgeAdp)
                End If
            End If
        Next
        ' Joinery runs only after every edge exists, because each joint needs the neighbouring
        ' edge.
        ApplyJoinery()
    End Sub

#End Region

#Region " Joinery Methods "

    ''' <summary>
    ''' Edges are joined in list order, each with the next one. The last edge wraps to the first
    ''' only when there are more than two edges, so two edges are joined once and a single edge
    ''' is never joined.
    ''' </summary>
    Private Sub ApplyJoinery()
        If EdgeAdps IsNot Nothing Then
            Dim startIndex As Integer = 0
            For Index As Integer = startIndex To EdgeAdps.Count - 1
                Dim edgeAdp As SurroundEdge = EdgeAdps(Index)
                Dim nextEdgeAdp As SurroundEdge = Nothing
                If Index < EdgeAdps.Count - 1 Then
                    nextEdgeAdp = EdgeAdps(Index + 1)
                ElseIf EdgeAdps.Count > 2 Then
                    'This is the last edge element but since we have more than 2 edge elements,
                    'then we need to wrap it back onto the first edge element
                    nextEdgeAdp = EdgeAdps(0)
                End If
                If edgeAdp IsNot Nothing AndAlso nextEdgeAdp IsNot Nothing Then ApplyJoinery(edgeAdp, nextEdgeAdp)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A side followed by the head or sill takes that end's joinery. A head or sill followed by
    ''' the left side takes the sill joinery, and followed by the right side takes the head
    ''' joinery. Any other pair leaves joineryToApply at the default ConstructionType value, and
    ''' it is passed on as is.
    ''' </summary>
    Private Sub ApplyJoinery(ByVal edge1 As SurroundEdge, ByVal edge2 As SurroundEdge)
        'Lets figure out which joinery to use.
        Dim joineryToApply As ConstructionType
        Select Case edge1.Location
            Case ComponentLocations.LeftSide, ComponentLocations.RightSide
                Select Case edge2.Location
                    Case ComponentLocations.Head
                        joineryToApply = CalculationSpecifications.RectangleHeadJoinery
                    Case ComponentLocations.Sill
                        joineryToApply = CalculationSpecifications.RectangleSillJoinery
                    Case Else
                        'Do nothing.
                End Select
            Case ComponentLocations.Head, ComponentLocations.Sill
                Select Case edge2.Location
                    Case ComponentLocations.LeftSide
                        joineryToApply = CalculationSpecifications.RectangleSillJoinery
                    Case ComponentLocations.RightSide
                        joineryToApply = CalculationSpecifications.RectangleHeadJoinery
                    Case Else
                        'Do nothing.
                End Select
            Case Else
                'Do nothing.
        End Select

        ApplyJoinery(edge1, edge2, joineryToApply)

    End Sub

    Protected Overridable Sub ApplyJoinery(ByVal edge1 As SurroundEdge, ByVal edge2 As SurroundEdge, ByVal joinery As ConstructionType)
        ' Edges that do not overlap get no joint.
        Dim intersection As AAdvacnedDrawingParametric = edge1.GetIntersectionObject(edge2)
        If intersection Is Nothing Then
            'No intersection found. Therefore we have nothing to apply joinery. 
            Exit Sub
        End If

        'The above code checked the intersection of the two edges.
        'We want to apply the connection cutout to both sides of the
        'surrounds. We can modify them by reference so we dont have
        'to explicitly set them after we apply the reveal types.
        Dim carveItems As New List(Of AAdvacnedDrawingParametric)
        Select Case joinery
            Case ConstructionType.Corner
                ' A corner joint runs a diagonal from the overlap vertex nearest the centre of
                ' both edges to the one farthest from it, then forms the two triangles on
                ' either side of that diagonal. Both triangles go to both edges, and each edge
                ' is carved by the first triangle that shares a component with it.
                Dim boundingBox As List(Of PointD) = GetJointBoundingBox(edge1, edge2)

                Dim originalCenter As PointD = SharedLibrary.MathHelpers.CalculateCenterOfMass(boundingBox.ToArray)

                Dim originalSortedList As New SortedList(Of Double, PointD)
                For Each vertex As PointD In intersection.GetAllVerticies
                    ' Vertices are keyed by their distance from the centre, so vertices at the
                    ' same distance overwrite each other and only the last one is kept.
                    originalSortedList(SharedLibrary.MathHelpers.GetDistanceBetweenPoints(originalCenter, vertex)) = vertex
                Next

                Dim edge As New LineComponent(originalSortedList.ElementAt(0).Value, originalSortedList.ElementAt(originalSortedList.Count - 1).Value, False)

                Dim polyLine As New GeneralShapeParametric()
                polyLine.Components.Add(edge)
                polyLine.Components.Add(New LineComponent(polyLine.Components.Last, New PointD(edge.EndX, edge.StartY), ComponentLocations.NotSpecified, False))
                polyLine.Components.Add(New LineComponent(polyLine.Components.Last, New PointD(edge.StartX, edge.StartY), ComponentLocations.NotSpecified, False))

                carveItems.Add(polyLine)

                polyLine = New GeneralShapeParametric()
                polyLine.Components.Add(edge)
                polyLine.Components.Add(New LineComponent(polyLine.Components.Last, New PointD(edge.StartX, edge.EndY), ComponentLocations.NotSpecified, False))
                polyLine.Components.Add(New LineComponent(polyLine.Components.Last, New PointD(edge.StartX, edge.StartY), ComponentLocations.NotSpecified, False))

                carveItems.Add(polyLine)


                ApplyCarveEdge(edge1, carveItems)
                ApplyCarveEdge(edge2, carveItems)

            ' Tongue and groove carves only the head and sill, so the sides keep their full
            ' length through the joint.
            Case ConstructionType.Tongue_and_Groove
                carveItems.Add(intersection)
                'If edge 1 is on the top or bottom and it is a tandg then carve it out.
                'Do the same for edge 2
                Select Case edge1.Location
                    Case ComponentLocations.Sill, ComponentLocations.Head
                        ApplyCarveEdge(edge1, carveItems)
                    Case Else
                        'Do nothing.
                End Select
                Select Case edge2.Location
                    Case ComponentLocations.Sill, ComponentLocations.Head
                        ApplyCarveEdge(edge2, carveItems)
                    Case Else
                        'Do nothing.
                End Select
            ' Butt joint carves every edge except the sill.
            Case ConstructionType.Butt_Joint
                carveItems.Add(intersection)
                'For butt joint we need to apply the connection to both.  (For now. Futurely we will give the option to choose one or the other) 
                'We do not apply it to the sill element
                Select Case edge1.Location
                    Case ComponentLocations.Sill
                        'Do nothing.
                    Case Else
                        ApplyCarveEdge(edge1, carveItems)
                End Select
                Select Case edge2.Location
                    Case ComponentLocations.Sill
                        'Do nothing.
                    Case Else
                        ApplyCarveEdge(edge2, carveItems)
                End Select
            ' Miter joint carves every edge except the head.
            Case ConstructionType.Miter_Joint
                carveItems.Add(intersection)
                'Carve ALL edges except the head. 
                Select Case edge1.Location
                    Case ComponentLocations.Head
                        'Do nothing.
                    Case Else
                        ApplyCarveEdge(edge1, carveItems)
                End Select
                Select Case edge2.Location
                    Case ComponentLocations.Head
                        'Do nothing.
                    Case Else
                        ApplyCarveEdge(edge2, carveItems)
                End Select
            Case Else
                Throw New NotSupportedException(String.Format("The {0} joinery is not supported.", joinery.ToString))
        End Select

    End Sub

    ''' <summary>
    ''' The box is taken around both edges' components together. When it has fewer than four
    ''' vertices, the union of both edges' own vertices is used instead.
    ''' </summary>
    Private Function GetJointBoundingBox(ByVal Edge1 As SurroundEdge, ByVal edge2 As SurroundEdge) As List(Of PointD)
        Dim boundingShape As New GeneralShapeParametric
        Dim boundingBox As New List(Of PointD)

        ' Union drops components that compare equal, so a component shared by both edges is
        ' counted once.
        boundingShape.Components.AddRange(Edge1.Components.Union(edge2.Components))
        boundingShape.RecalcuatePropertiesFromComponents()

        '- Check if the simple triangulation remains a rectangle.  I.E. no gull wings or arches.
        boundingBox.AddRange(boundingShape.GetBoundingShape.GetAllVerticies)

        'Some polygons can have multiple verticies on a side if it is a captain glass
        'or other fancy shapes. Captain or orielized often have vertices on each side
        'if they are orielized. In these situaions, we just return the original 
        '  (Note: We may be able to divide and conquer if they are congruent. HOWEVER we 
        '  do not need that much granularity for our needs. 
        '  This is an evolve when we need it.) 
        If boundingBox.Count < 4 Then
            boundingBox = Edge1.GetAllVerticies.Union(edge2.GetAllVerticies).ToList
        End If

        Return boundingBox
    End Function

    ''' <summary>
    ''' At most one carve is applied per call. It happens only when some component of a carve
    ''' shape matches a component of the edge, and it returns True as soon as that carve
    ''' succeeds.
    ''' </summary>
    Private Function ApplyCarveEdge(ByVal edge As SurroundEdge, ByVal carveItems As List(Of AAdvacnedDrawingParametric)) As Boolean
        For Each carveAdp As AAdvacnedDrawingParametric In carveItems
            For Each carveComponent As IComponent In carveAdp.Components
                For Each edgeComponent As IComponent In edge.Components
                    If carveComponent.ComponentsMatch(edgeComponent) Then
                        Dim editedEdge As AAdvacnedDrawingParametric = CarveEdge(edge, carveAdp)
                        ' When the clipper produces nothing, the edge is left unchanged and
                        ' the search continues.
                        If editedEdge IsNot Nothing Then
                            edge.SimpleCopyFromExisting(editedEdge)
                            edge.RecalcuatePropertiesFromComponents()
                            Return True
                        End If
                    End If
                Next
            Next
        Next
        Return False
    End Function

    Private Function CarveEdge(ByVal edge As SurroundEdge, ByVal carveAdp As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Dim dataAccess As IDataAccess = GetDataAccess()
        ' Metric is used when no data access is available.
        Dim measurementType As ManufacturerMeasurementTypes = ManufacturerMeasurementTypes.Metric

        If dataAccess IsNot Nothing Then
            measurementType = dataAccess.BackendMeasurementType
        End If

        Dim clipper As New ParadigmClipper(measurementType)
        Dim carvedShape As IEnumerable(Of AEdge) = clipper.CarveShape(EdgeFactory.BuildEdges(edge, clipper), EdgeFactory.BuildEdges(carveAdp, clipper))
        If carvedShape IsNot Nothing Then
            Dim retParam As GeneralShapeParametric = New GeneralShapeParametric
            retParam.Components.AddRange(ParadigmClipper.ToAdpComponents(carvedShape))
            Return retParam
        End If
        Return Nothing
    End Function

#End Region

#Region " Shared Methods to Determine What Is Allowed To Have A Surround "

    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function

#End Region

#Region " Sync Overrides "

    Protected offsetCache As SurroundAdornerCalculationSpecification = Nothing

    ''' <summary>
    ''' IsSyncRequired must run before SyncFromDrawingParameters, because it fills the cache
    ''' that the sync reads. The cache is kept only when the parameter values differ from the
    ''' current specifications by more than 0.001.
    ''' </summary>
    Protected Friend Overridable Function IsSyncRequired(ByVal parameters As ParametricParameterList) As Boolean
        'CreateSyncSpecifications will fill the cache with the paramter values.
        offsetCache = CreateSyncSpecifications(parameters)
        If offsetCache.EqualWithinTolerance(CalculationSpecifications, 0.001) Then
            offsetCache = Nothing
        End If
        'Sync is only required if there is a cache to sync from.
        Return offsetCache IsNot Nothing
    End Function

    Protected Overridable Function CreateSyncSpecifications(parameters As ParametricParameterList) As SurroundAdornerCalculationSpecification
        'Create a dummy adp will all default values.
        Dim synchSpec As New SurroundAdornerCalculationSpecification(Nothing, CalculationSpecifications.SurroundParameterType)
        SetDefaultCalculationSpecs(synchSpec)

        'Write the values stamped on the adp into our calculation specifications.
        synchSpec.FillOffsetsFromParameters(parameters)
        Return synchSpec
    End Function

    Public Overridable Sub SetDefaultCalculationSpecs(oSpec As SurroundAdornerCalculationSpecification)
        oSpec.RectangleHeadJoinery = ConstructionType.Corner
        oSpec.RectangleSillJoinery = ConstructionType.Corner
        'No need to set head/sill conection type. That property is normaly hidden to the user. 
        'only frames may set a different value. For normalized is transoms, frames will override
        'this function and the default head and sill connection type will be tandg because it is 
        'specified in the config
    End Sub

    Protected Friend Overridable Sub SyncFromDrawingParameters(parameters As ParametricParameterList)
        'Note: rather than have the parent call get drawing parameters on the shape, 
        '      we call the accessor on the incoming root to make sure the constructor 
        '      was evaluated on it. If we had two parents that were different classes 
        '      but had the same interface, we would have issuses. 

        'Even though we are not currently syncing, this should not log anythign.
        If offsetCache Is Nothing Then Exit Sub

        ' With history off, nothing is logged, but the six values below are still copied. Side
        ' colours are compared with Equals, and the other numeric values within 0.001.
        If HistoryEnabled Then
            If Not CalculationSpecifications.Offsets.EqualWithinTolerance(offsetCache.Offsets, 0.001) Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Offsets", _
                                              CalculationSpecifications.Offsets.ToString, offsetCache.Offsets.ToString, "SyncFromDrawingParameters"))
            End If
            If Not CalculationSpecifications.FaceThickness.EqualWithinTolerance(offsetCache.FaceThickness, 0.001) Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Thickness", _
                                              CalculationSpecifications.FaceThickness.ToString, offsetCache.FaceThickness.ToString, "SyncFromDrawingParameters"))
            End If
            If Not CalculationSpecifications.SideColors.Equals(offsetCache.SideColors) Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Fills", _
                                              CalculationSpecifications.SideColors.ToString, offsetCache.SideColors.ToString, "SyncFromDrawingParameters"))
            End If
            If CalculationSpecifications.RectangleHeadJoinery <> offsetCache.RectangleHeadJoinery Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Joinery", _
                                              CalculationSpecifications.RectangleHeadJoinery.ToString, offsetCache.RectangleHeadJoinery.ToString, "SyncFromDrawingParameters"))

            End If
            If CalculationSpecifications.RectangleSillJoinery <> offsetCache.RectangleSillJoinery Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Joinery", _
                                              CalculationSpecifications.RectangleSillJoinery.ToString, offsetCache.RectangleSillJoinery.ToString, "SyncFromDrawingParameters"))

            End If
            If CalculationSpecifications.SurroundDrawingEnabled <> offsetCache.SurroundDrawingEnabled Then
                AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "EDS Surround Enabled", _
                                              CalculationSpecifications.SurroundDrawingEnabled.ToString, offsetCache.SurroundDrawingEnabled.ToString, "SyncFromDrawingParameters"))
            End If
        End If
        'Parent drawing parameters are set. Set this ones now.
        CalculationSpecifications.Offsets = offsetCache.Offsets
        CalculationSpecifications.FaceThickness = offsetCache.FaceThickness
        CalculationSpecifications.SideColors = offsetCache.SideColors
        CalculationSpecifications.RectangleHeadJoinery = offsetCache.RectangleHeadJoinery
        CalculationSpecifications.RectangleSillJoinery = offsetCache.RectangleSillJoinery
        CalculationSpecifications.SurroundDrawingEnabled = offsetCache.SurroundDrawingEnabled

        'Clear out our cache so as not to sync again on the same data.
        offsetCache = Nothing
    End Sub

#End Region

#Region "SimpleCopy Methods"

    Protected Overrides Function GetClonedInstance(source As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        ' The clone uses the one-argument constructor, so it has no surround type until
        ' CopyFromExisting sets one.
        Return New SurroundAdorner(source)
    End Function

    Public Overrides Sub CopyFromExisting(ByVal source As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(source)

        Dim existing As SurroundAdorner = TryCast(source, SurroundAdorner)

        If existing IsNot Nothing Then
            SurroundType = existing.SurroundType
            ' The spec is cloned so that the copy and the source can change their settings
            ' independently.
            CalculationSpecifications = DirectCast(existing.CalculationSpecifications.Clone(), SurroundAdornerCalculationSpecification)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Frame surround: tongue and groove at the head, butt joint at the sill, enabled by default,
''' and laid on the parent frame's own outline.
''' </summary>
Friend Class EdsFrameSurroundAdorner : Inherits SurroundAdorner
    Public Sub New(adp As AAdvacnedDrawingParametric, typeOfSurround As String)
        MyBase.New(adp, typeOfSurround)
    End Sub
    Public Shadows ReadOnly Property ParentADP As EdsFrameAdp
        Get
            ' This is Nothing when the parent is not an EdsFrameAdp, and the members below
            ' read it without a check.
            Return TryCast(MyBase.ParentADP, EdsFrameAdp)
        End Get
    End Property
    Public Overrides Sub SetDefaultCalculationSpecs(oSpec As SurroundAdornerCalculationSpecification)
        MyBase.SetDefaultCalculationSpecs(oSpec)
        oSpec.RectangleHeadJoinery = ConstructionType.Tongue_and_Groove
        oSpec.RectangleSillJoinery = ConstructionType.Butt_Joint

        oSpec.SurroundDrawingEnabled = True
    End Sub

    Protected Overrides Sub RecalculateOuterPerimeter()
        ' No offset is applied, so the surround's outer perimeter matches the parent frame's
        ' outline.
        SimpleCopyFromExisting(Me.ParentADP, False)
        RecalcuatePropertiesFromComponents()
    End Sub

    Protected Overrides Function CreateSyncSpecifications(parameters As ParametricParameterList) As SurroundAdornerCalculationSpecification
        Dim synchSpec As SurroundAdornerCalculationSpecification = MyBase.CreateSyncSpecifications(parameters)

        ' For transom units, the offsets come from the frame-to-glass values, and the face
        ' thickness is frame-to-glass plus glass-to-daylight-opening.
        If ParentADP.UnitsAreTransoms Then
            'Write the values stamped on the adp into our calculation specifications.
            Dim tempTransomSpecs As New EdsTransomCalculationSpecifications(Nothing, parameters)
            synchSpec.Offsets = tempTransomSpecs.FrameToGlassOffsets
            synchSpec.FaceThickness = tempTransomSpecs.GlassToDaylightOpeningOffsets + tempTransomSpecs.FrameToGlassOffsets
        End If
        Return synchSpec
    End Function
End Class
