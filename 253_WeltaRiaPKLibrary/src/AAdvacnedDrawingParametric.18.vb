' Boolean-style outline operations for advanced drawing parametrics: carving this outline against
' another, filling an enclosed area from a start point, and splitting a target outline into child
' outlines along this outline's components. Each operation builds a new GeneralShapeParametric
' from this instance and clears its components. It then adds components traced by the shared
' helpers GetComponentsFromParings, GetFilledADP or GetComponentsFromOuterCalculationV2. Points
' are matched with a 0.001 tolerance on each axis instead of exact equality. A non-empty result
' then gets generic component locations, a clockwise sort and a property recalculation.
Imports WeltaRia.DrawingObjects
Imports ZALDETIA.SharedLibrary
Imports ZALDETIA.SharedLibrary.DrawingHelpers
Imports System.ComponentModel.Design.Serialization
Imports ZALDETIA.Interface
Imports System.ComponentModel.Design
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, System.ComponentModel.INotifyPropertyChanged
#Region "Events"

#End Region

#Region "Componentization Methods"

#Region "Define additional change related properties here"

#End Region
#Region "State Handlers for preprocessing, post processing and processing"

#End Region

#Region "Additional properties here"


#End Region
#End Region

#Region "Custom Properties - Advanced Drawing Parametric"

#End Region

#Region "Boolean Based Opperations"
    ''' <summary>
    ''' Generates a parametric that is the outer overlapping portion of this ADP and the provided ADP
    ''' </summary>
    ''' <param name="CompairParametric">The AdvancedDrawingParamtric that is used as the base to carve this ADP</param>
    ''' <returns>New ADP of the exterior common area</returns>
    ''' <remarks></remarks>
    Public Function GetCarvedObject(ByVal CompairParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        ' The result starts from this instance but with its components cleared. If no
        ' intersections are found further down, the caller gets this empty shape back.
        Dim NewParametric As New GeneralShapeParametric(Me)
        NewParametric.Components.Clear()

        ' Vertex details for this outline, one entry per distinct corner. Entries gain
        ' intersection links later when an intersection lands on them.
        Dim LocalIntersectPointDetails As New List(Of ExtendedPointDetails)
        ' Vertex details for the compared outline, kept apart so the later steps can treat foreign
        ' corners differently from local ones.
        Dim ComparerIntersectPointDetails As New List(Of ExtendedPointDetails)

        ' Only holds crossings that match no vertex of either outline. Crossings that land on a
        ' vertex update that vertex entry instead.
        Dim IntersectPointDetails As New List(Of ExtendedPointDetails)
        ' Keys are the points chosen for the result. The integer values are always 0. Remove is
        ' used before re-adding a key so that Dictionary.Add does not throw on a duplicate.
        Dim NewEndPointComponentIndex As New Dictionary(Of ExtendedPointDetails, Integer)

        '*******  Carve Processing Area  *******************************************************************************
        'First get all the vertex information from all components
        For Each VertexPoint As PointD In GetAllVerticies()
            ' Collapses repeated vertices. For example, (2, 3) and (2.0004, 3) fall within 0.001
            ' on both axes and keep only the first entry.
            Dim PointExists As Boolean = False
            For Each ePointDetail As ExtendedPointDetails In LocalIntersectPointDetails
                If Math.Abs(VertexPoint.X - ePointDetail.SourcePoint.X) < 0.001 And Math.Abs(VertexPoint.Y - ePointDetail.SourcePoint.Y) < 0.001 Then
                    PointExists = True
                    Exit For
                End If
            Next
            If Not PointExists Then
                Dim ePointDetail As New ExtendedPointDetails(VertexPoint)
                ' Each component of this outline that passes through the vertex is recorded with
                ' its owner. This lets later steps tell which edges meet at the point.
                For Each c As IComponent In Components
                    If c.IsPointOnLine(ePointDetail.SourcePoint) Then
                        ePointDetail.LinkedComponents.Add(New PolygonComponentParing(Me, c))
                    End If
                Next

                ' Local vertices are flagged as vertices only. IsForeignPoint is left unset so
                ' they stay distinguishable from the compared outline's corners.
                ePointDetail.IsVertex = True
                LocalIntersectPointDetails.Add(ePointDetail)
            End If
        Next
        ' Same de-duplication and linking as above, but against the compared outline's own
        ' components.
        For Each VertexPoint As PointD In CompairParametric.GetAllVerticies
            Dim PointExists As Boolean = False
            For Each ePointDetail As ExtendedPointDetails In ComparerIntersectPointDetails
                If Math.Abs(VertexPoint.X - ePointDetail.SourcePoint.X) < 0.001 And Math.Abs(VertexPoint.Y - ePointDetail.SourcePoint.Y) < 0.001 Then
                    PointExists = True
                    Exit For
                End If
            Next
            If Not PointExists Then
                Dim ePointDetail As New ExtendedPointDetails(VertexPoint)
                For Each c As IComponent In CompairParametric.Components
                    If c.IsPointOnLine(ePointDetail.SourcePoint) Then
                        ePointDetail.LinkedComponents.Add(New PolygonComponentParing(CompairParametric, c))
                    End If
                Next

                ePointDetail.IsVertex = True
                ' Marks the corner as belonging to the compared outline.
                ePointDetail.IsForeignPoint = True
                ComparerIntersectPointDetails.Add(ePointDetail)
            End If
        Next
        'Next handle primary poolygon intersection
        'There are 3 different cases: 
        'Local corner point intersecting a adp component 
        'Compair corner point intersecting a ADP component
        '2 Adp Components Crossing
        Dim AllIntersectionPoints As List(Of PointD) = Me.GetIntersectionPoints(CompairParametric)
        If AllIntersectionPoints.Count > 0 Then

            '*******  Process Intersection Points  *************************************************************************
            'First step - Get all the intersection points and resolve any point conflics (i.e. same points vs different)
            For Each IntersectionPoint As PointD In AllIntersectionPoints

                ' Three tolerance searches follow. One looks for an existing crossing, one for a
                ' local vertex and one for a compared vertex. A crossing can match both vertex
                ' lists when the two outlines share a corner.
                Dim IntersectPointExists As Boolean = False
                Dim VertexPointExists As Boolean = False
                Dim LocalPointList As List(Of ExtendedPointDetails) = Nothing
                Dim LocalPointIndex As Integer = 0
                Dim CompairPointList As List(Of ExtendedPointDetails) = Nothing
                Dim CompairPointIndex As Integer = 0

                For Each IntersectPoint As ExtendedPointDetails In IntersectPointDetails
                    If Math.Abs(IntersectionPoint.X - IntersectPoint.SourcePoint.X) < 0.001 And Math.Abs(IntersectionPoint.Y - IntersectPoint.SourcePoint.Y) < 0.001 Then
                        IntersectPointExists = True
                        Exit For
                    End If
                Next
                For Each VertexPoint As ExtendedPointDetails In LocalIntersectPointDetails
                    If Math.Abs(IntersectionPoint.X - VertexPoint.SourcePoint.X) < 0.001 And Math.Abs(IntersectionPoint.Y - VertexPoint.SourcePoint.Y) < 0.001 Then
                        VertexPointExists = True
                        LocalPointList = LocalIntersectPointDetails
                        ' The index is kept so the matched entry can be updated in place below. It
                        ' does not fall back to 0, because LocalPointList stays Nothing when
                        ' nothing matches.
                        LocalPointIndex = LocalPointList.IndexOf(VertexPoint)
                        Exit For
                    End If
                Next
                For Each VertexPoint As ExtendedPointDetails In ComparerIntersectPointDetails
                    If Math.Abs(IntersectionPoint.X - VertexPoint.SourcePoint.X) < 0.001 And Math.Abs(IntersectionPoint.Y - VertexPoint.SourcePoint.Y) < 0.001 Then
                        VertexPointExists = True
                        CompairPointList = ComparerIntersectPointDetails
                        CompairPointIndex = CompairPointList.IndexOf(VertexPoint)
                        Exit For
                    End If
                Next
                ' Crossings already recorded within tolerance are skipped, so each distinct
                ' crossing is processed once.
                If Not IntersectPointExists Then
                    'Create New Base Point and Add to list
                    If Not VertexPointExists Then
                        'Brand new intersection point
                        Dim NewIntersectionPointDetails As New ExtendedPointDetails(IntersectionPoint)
                        ' A new crossing is linked to every component from both outlines that
                        ' passes through it. This gives up to four pairings for a plain
                        ' edge-over-edge crossing.
                        For Each c As IComponent In Components
                            If c.IsPointOnLine(NewIntersectionPointDetails.SourcePoint) Then
                                NewIntersectionPointDetails.LinkedComponents.Add(New PolygonComponentParing(Me, c))
                            End If
                        Next
                        For Each c As IComponent In CompairParametric.Components
                            If c.IsPointOnLine(NewIntersectionPointDetails.SourcePoint) Then
                                NewIntersectionPointDetails.LinkedComponents.Add(New PolygonComponentParing(CompairParametric, c))
                            End If
                        Next

                        ' Only crossings that match no vertex are flagged and stored here.
                        NewIntersectionPointDetails.IsIntersectionPoint = True
                        IntersectPointDetails.Add(NewIntersectionPointDetails)
                    Else ' Modify and add vertex point to interesection point
                        'Local Point Intersection

                        If Not IsNothing(LocalPointList) Then
                            ' The local vertex at the crossing is promoted to an intersection
                            ' point. Pairings from both outlines are added unless the Contains
                            ' check already finds them.
                            Dim pointDetail As ExtendedPointDetails = LocalPointList(LocalPointIndex)
                            pointDetail.IsIntersectionPoint = True
                            For Each c As IComponent In Components
                                If c.IsPointOnLine(pointDetail.SourcePoint) Then
                                    Dim newPariing As New PolygonComponentParing(Me, c)
                                    If Not pointDetail.LinkedComponents.Contains(newPariing) Then
                                        pointDetail.LinkedComponents.Add(newPariing)
                                    End If
                                End If
                            Next
                            For Each c As IComponent In CompairParametric.Components
                                If c.IsPointOnLine(pointDetail.SourcePoint) Then
                                    Dim newPariing As New PolygonComponentParing(CompairParametric, c)
                                    If Not pointDetail.LinkedComponents.Contains(newPariing) Then
                                        pointDetail.LinkedComponents.Add(newPariing)
                                    End If
                                End If
                            Next

                            ' Writes the updated entry back into the list at the same index so the
                            ' list holds the promoted point.
                            LocalPointList(LocalPointIndex) = pointDetail
                        End If
                        If Not IsNothing(CompairPointList) Then
                            ' Same promotion for a compared-outline corner that coincides with the
                            ' crossing. A shared corner can update both lists in one pass.
                            Dim pointDetail As ExtendedPointDetails = CompairPointList(CompairPointIndex)
                            pointDetail.IsIntersectionPoint = True
                            For Each c As IComponent In Components
                                If c.IsPointOnLine(pointDetail.SourcePoint) Then
                                    Dim newPariing As New PolygonComponentParing(Me, c)
                                    If Not pointDetail.LinkedComponents.Contains(newPariing) Then
                                        pointDetail.LinkedComponents.Add(newPariing)
                                    End If
                                End If
                            Next
                            For Each c As IComponent In CompairParametric.Components
                                If c.IsPointOnLine(pointDetail.SourcePoint) Then
                                    Dim newPariing As New PolygonComponentParing(CompairParametric, c)
                                    If Not pointDetail.LinkedComponents.Contains(newPariing) Then
                                        pointDetail.LinkedComponents.Add(newPariing)
                                    End If
                                End If
                            Next

                            CompairPointList(CompairPointIndex) = pointDetail
                        End If

                    End If
                End If
            Next

            '*******  Process Local Corner Points which are outside the ADP to Compair  ************************************
            'Next we need to handle Corner Points which are outside the ADP to Compair
            For Each VertexPoint As ExtendedPointDetails In LocalIntersectPointDetails

                ' A local vertex lying on any compared edge is not treated as outside, whatever
                ' its crossing count.
                Dim PointIsOnLine As Boolean = False
                For Each c As IComponent In CompairParametric.Components
                    If c.IsPointOnLine(VertexPoint.SourcePoint) Then
                        PointIsOnLine = True
                        Exit For
                    End If
                Next
                ' An even crossing number of the vertex against the compared outline's points is
                ' treated as outside. Such local corners become end points of the carved shape.
                If Not PointIsOnLine And MathHelpers.GetCrossingNumber(VertexPoint.SourcePoint, CompairParametric.GetAllPoints.ToArray) Mod 2 = 0 Then
                    ' Local vertices promoted to intersection points in the earlier pass are left
                    ' out here.
                    If Not VertexPoint.IsIntersectionPoint Then NewEndPointComponentIndex.Add(VertexPoint, 0)
                End If
            Next

            '*******  Process Compair Corner Points which are inside this ADP  *********************************************
            For Each VertexPoint As ExtendedPointDetails In ComparerIntersectPointDetails
                Dim PointIsOnLine As Boolean = False
                For Each c As IComponent In Components
                    If c.IsPointOnLine(VertexPoint.SourcePoint) Then
                        PointIsOnLine = True
                        Exit For
                    End If
                Next
                ' The reverse test applies to compared corners. An odd crossing count against this
                ' outline's points, with the corner not on any of its edges, counts as inside and
                ' keeps the corner.
                If Not PointIsOnLine And Not (MathHelpers.GetCrossingNumber(VertexPoint.SourcePoint, Me.GetAllPoints.ToArray) Mod 2 = 0) Then
                    NewEndPointComponentIndex.Add(VertexPoint, 0)
                ElseIf VertexPoint.IsIntersectionPoint And VertexPoint.LinkedComponents.Count < 4 Then
                    NewEndPointComponentIndex.Add(VertexPoint, 0)
                End If
            Next

            '*******  Process Intersection Points  **************************************************************************
            'Then Handle Intersection Points
            'Frist we have to find all the intersection points which match a compair vertex point
            'if the intersection point is a corner of the compair then it should not be added
            For Each IntersectionPoint As ExtendedPointDetails In IntersectPointDetails
                ' Each plain crossing is checked against the compared corners within tolerance
                ' before it is added to the end points.
                Dim VertexFound As Boolean = False
                Dim CompairVertexPoint As ExtendedPointDetails = Nothing
                For Each VertexPoint As ExtendedPointDetails In ComparerIntersectPointDetails

                    If Math.Abs(IntersectionPoint.SourcePoint.X - VertexPoint.SourcePoint.X) < 0.001 And Math.Abs(IntersectionPoint.SourcePoint.Y - VertexPoint.SourcePoint.Y) < 0.001 Then
                        VertexFound = True
                        CompairVertexPoint = VertexPoint
                        Exit For
                    End If
                Next
                If Not VertexFound Then
                    ' No matching compared corner, so the crossing itself becomes an end point.
                    NewEndPointComponentIndex.Add(IntersectionPoint, 0)
                Else
                    'remove vertex point and replace with intersection point
                    NewEndPointComponentIndex.Remove(CompairVertexPoint)
                    ' The corner takes over the crossing's intersection flag and its component
                    ' links. The traced result then uses the corner entry with the combined
                    ' pairings.
                    CompairVertexPoint.IsIntersectionPoint = IntersectionPoint.IsIntersectionPoint

                    'Propogate IntersectionPoint Component links
                    For Each Pariing As PolygonComponentParing In IntersectionPoint.LinkedComponents
                        If Not CompairVertexPoint.LinkedComponents.Contains(Pariing) Then
                            CompairVertexPoint.LinkedComponents.Add(Pariing)
                        End If
                    Next

                    ' Re-added with the merged links in place of the separate crossing entry.
                    NewEndPointComponentIndex.Add(CompairVertexPoint, 0)
                End If
            Next
            '*******  New ADP Construction of end points and end components  ***********************************************
            'Finally create a parametric with all needed points
            NewParametric.Components.AddRange(GetComponentsFromParings(NewEndPointComponentIndex))
            ' Post-processing only runs when components were produced, leaving an empty result
            ' untouched.
            If NewParametric.Components.Count > 0 Then
                ' Locations are assigned, then the components are sorted clockwise, and the
                ' shape's properties are derived from the final component set.
                DrawingHelpers.AssignGenericComponentLocations(NewParametric.Components.ToArray)
                NewParametric.SortComponentsClockwise()
                NewParametric.RecalcuatePropertiesFromComponents()
            End If
        End If
        Return NewParametric
    End Function
    ''' <summary>
    ''' Given a set of valid graphic components will attempt to generate an enclosed area from the start point of the first component
    ''' </summary>
    ''' <param name="CompairComponents">Valid Components</param>
    ''' <returns>New ADP which is the end result of the fill attempt (or nothing if this ADP has no components)</returns>
    ''' <remarks></remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent) As AAdvacnedDrawingParametric
        ' With no components there is no default start point, so Nothing is returned instead of a
        ' shape.
        If Components.Count > 0 Then
            ' Uses the first component's start point as the fill origin.
            Return GetFilledObject(CompairComponents, Components(0).StartPoint)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Given a set of valid graphic components will attempt to generate an enclosed area from the provided source point
    ''' </summary>
    ''' <param name="CompairComponents">Valid Components</param>
    ''' <param name="FillSource">Point to start fill process</param>
    ''' <returns>New ADP which is the end result of the carve attempt (or nothing if the process fails)</returns>
    ''' <remarks></remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD) As AAdvacnedDrawingParametric
        ' Delegates with the non-ordered flag set to True.
        Return GetFilledObject(CompairComponents, FillSource, True)
    End Function
    ''' <summary>
    ''' Given a set of valid graphic components will attempt to generate an enclosed area from the provided source point
    ''' </summary>
    ''' <param name="CompairComponents">Valid Components</param>
    ''' <param name="FillSource">Point to start fill process</param>
    ''' <param name="NonOrderedComponents">Flag indicating that the  components are not in order</param>
    ''' <returns>New ADP which is the end result of the carve attempt (or nothing if the process fails)</returns>
    ''' <remarks></remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD, ByVal NonOrderedComponents As Boolean) As AAdvacnedDrawingParametric
        ' The new shape is built from this instance and then emptied, so only what GetFilledADP
        ' adds ends up in it.
        Dim NewParametric As New GeneralShapeParametric(Me)
        NewParametric.Components.Clear()
        'Fill the new parametric using the shared subroutine
        GetFilledADP(CompairComponents, FillSource, NewParametric)
        Return NewParametric

    End Function
    ''' <summary>
    ''' Generates a new ADP by filling an enclosed area from its bottom left most vertex
    ''' </summary>
    ''' <param name="CompairComponents">Graphic Components</param>
    ''' <param name="FillSource">Not used</param>
    ''' <returns>New ADP reprsenting filled area</returns>
    ''' <remarks></remarks>
    <Obsolete("Generates a new ADP by filling an enclosed area from its bottom left most vertex")>
    Public Function GetFilledObjectFromBottomLeftVertex(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD) As AAdvacnedDrawingParametric
        Dim NewParametric As New GeneralShapeParametric
        ' Starts with no point and no list, so Components stays Nothing until a component touching
        ' FillSource is found.
        Dim SelectedPointComponents As New PointComponentsParing(Nothing, Nothing)
        Dim PointFound As Boolean = False
        ' Collects every component whose start or end point lies within 0.001 of FillSource on
        ' both axes.
        For Each c As IComponent In CompairComponents
            If Math.Abs(c.StartPoint.X - FillSource.X) < 0.001 And Math.Abs(c.StartPoint.Y - FillSource.Y) < 0.001 Or _
                Math.Abs(c.EndPoint.X - FillSource.X) < 0.001 And Math.Abs(c.EndPoint.Y - FillSource.Y) < 0.001 Then
                If Not PointFound Then
                    PointFound = True
                    SelectedPointComponents = New PointComponentsParing(FillSource, New List(Of IComponent))
                    SelectedPointComponents.Components.Add(c)
                Else
                    ' Later matches are appended to the list created on the first match.
                    If Not IsNothing(SelectedPointComponents.Components) Then SelectedPointComponents.Components.Add(c)
                End If
            End If
        Next
        If PointFound Then
            Dim LeftMostComponent As IComponent = Nothing
            ' Starts at Double.MaxValue so the first vector that can be built always becomes the
            ' current minimum.
            Dim LeftMostDirection As Double = Double.MaxValue
            Dim VectorComponents As New Dictionary(Of IComponent, IComponent)
            ' Each vector is built from FillSource toward the component's far end, so direction is
            ' measured outward from the fill point whatever the component's own orientation.
            For Each c As IComponent In SelectedPointComponents.Components
                Dim vc As VectorComponent = Nothing
                If Math.Abs(c.StartPoint.X - SelectedPointComponents.SourcePoint.X) < 0.001 And Math.Abs(c.StartPoint.Y - SelectedPointComponents.SourcePoint.Y) < 0.001 Then
                    vc = New VectorComponent
                    vc.GenerateFromStartPointEndPoint(SelectedPointComponents.SourcePoint, c.EndPoint)
                ElseIf Math.Abs(c.EndPoint.X - SelectedPointComponents.SourcePoint.X) < 0.001 And Math.Abs(c.EndPoint.Y - SelectedPointComponents.SourcePoint.Y) < 0.001 Then
                    vc = New VectorComponent
                    vc.GenerateFromStartPointEndPoint(SelectedPointComponents.SourcePoint, c.StartPoint)
                End If
                If Not IsNothing(vc) Then
                    ' The component with the smallest AbsoluteDirection is chosen as the first
                    ' edge to trace. On a tie the earlier component stays.
                    If vc.AbsoluteDirection < LeftMostDirection Then
                        LeftMostDirection = vc.AbsoluteDirection
                        LeftMostComponent = c
                    End If
                End If
            Next
            If Not IsNothing(FillSource) And Not IsNothing(LeftMostComponent) Then
                Dim ClockWise As Boolean = False
                Dim LeastDirectionVector As New VectorComponent
                ' Traversal direction comes from the chosen component's own start-to-end
                ' direction. A direction of 0 (pointing along +X) or anything up to π/2, or above
                ' 3π/2, gives clockwise. A direction of π gives counter-clockwise.
                LeastDirectionVector.GenerateFromStartPointEndPoint(LeftMostComponent.StartPoint, LeftMostComponent.EndPoint)
                If LeastDirectionVector.Direction > (3 * Math.PI / 2) Or LeastDirectionVector.Direction <= Math.PI / 2 Then
                    ClockWise = True
                Else
                    ClockWise = False
                End If

                ' Tracing starts and must end at FillSource, beginning with the chosen component.
                NewParametric.Components.AddRange(GetComponentsFromOuterCalculationV2(CompairComponents, FillSource, FillSource, LeftMostComponent, ClockWise, True, 0))
            End If
            If NewParametric.Components.Count > 0 Then
                ' Here sorting happens before locations are assigned, and the properties are
                ' recalculated last.
                NewParametric.SortComponentsClockwise()
                DrawingHelpers.AssignGenericComponentLocations(NewParametric.Components.ToArray)
                NewParametric.RecalcuatePropertiesFromComponents()
            End If
        End If
        Return NewParametric
    End Function
    ''' <summary>
    ''' Carves an ADP into two or more other ADPs based on this ADPs shape
    ''' </summary>
    ''' <param name="TargetParametric">ADP to be carved</param>
    ''' <returns>Array of new ADPs based on the shape of this ADP</returns>
    ''' <remarks>If the function can not carve the supplied ADP it will return an empty array</remarks>
    Public Function AdvancedCarve(ByVal TargetParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric()
        ' One child outline is produced for each intersection that opens onto the inside of the
        ' target.
        Dim ChildParametrics As New List(Of AAdvacnedDrawingParametric)
        ' Intersections already handled, plus every vertex of each child built, so later
        ' intersections on a child's boundary are skipped.
        Dim IntersectVertexPoints As New List(Of PointD)
        '******************************************************************************************************************
        Dim LastComponent As IComponent = If(TargetParametric.Components.Count > 0, TargetParametric.Components(TargetParametric.Components.Count - 1), Nothing)
        ' Every target component is tested against every carving component.
        For Each Component As IComponent In TargetParametric.Components
            For Each CarveComponent As IComponent In Components
                For Each IntersectionPoint As PointD In Component.GetIntersectionPoints(CarveComponent)
                    Dim VertexFound As Boolean = False
                    For Each IPoint As PointD In IntersectVertexPoints
                        ' Intersections within 0.001 of an already recorded point on both axes are
                        ' ignored.
                        If Math.Abs(IPoint.X - IntersectionPoint.X) < 0.001 And Math.Abs(IPoint.Y - IntersectionPoint.Y) < 0.001 Then
                            VertexFound = True
                            Exit For
                        End If
                    Next
                    If Not VertexFound Then
                        ' Probe distance, in drawing units, used to step off the intersection
                        ' along the carving component.
                        Dim ClickOffsetMagnitude As Double = 0.1
                        Dim NewParametricFound As Boolean = False
                        Dim ClockWise As Boolean
                        Dim ClickDestinationPoint As PointD
                        Dim NewParametricPoint As PointD
                        ' At the carving component's start point the probe goes toward its end
                        ' point.
                        If Math.Abs(IntersectionPoint.X - CarveComponent.StartPoint.X) < 0.001 And Math.Abs(IntersectionPoint.Y - CarveComponent.StartPoint.Y) < 0.001 Then
                            Dim CV As New VectorComponent
                            CV.GenerateFromStartPointEndPoint(CarveComponent.StartPoint, CarveComponent.EndPoint)
                            ' The vector keeps its direction but is scaled to the probe distance,
                            ' giving a point just off the intersection.
                            CV.Magnitude = ClickOffsetMagnitude
                            ClickDestinationPoint = CV.GetDestinationPoint(CarveComponent.StartPoint)
                            ' The target's IsPointInside check on the probe decides whether a
                            ' region exists on this side.
                            If TargetParametric.IsPointInside(ClickDestinationPoint) Then
                                NewParametricFound = True
                            End If
                            NewParametricPoint = ClickDestinationPoint
                            ClockWise = True
                        ElseIf Math.Abs(IntersectionPoint.X - CarveComponent.EndPoint.X) < 0.001 And Math.Abs(IntersectionPoint.Y - CarveComponent.EndPoint.Y) < 0.001 Then
                            Dim CV As New VectorComponent
                            CV.GenerateFromStartPointEndPoint(CarveComponent.EndPoint, CarveComponent.StartPoint)
                            CV.Magnitude = ClickOffsetMagnitude
                            ClickDestinationPoint = CV.GetDestinationPoint(CarveComponent.EndPoint)
                            If TargetParametric.IsPointInside(ClickDestinationPoint) Then
                                NewParametricFound = True
                            End If
                            NewParametricPoint = ClickDestinationPoint
                            ClockWise = False
                        Else
                            ' For an intersection in the middle of the carving component, the
                            ' probe goes toward its start first, then toward its end. For example,
                            ' a carve edge from (5, -2) to (5, 3) crossing a target edge at (5, 0)
                            ' would probe near (5, -0.1), then near (5, 0.1).
                            Dim VertexComponent As New VectorComponent
                            VertexComponent.GenerateFromStartPointEndPoint(IntersectionPoint, CarveComponent.StartPoint)

                            VertexComponent.Magnitude = ClickOffsetMagnitude
                            ClickDestinationPoint = VertexComponent.GetDestinationPoint(IntersectionPoint)
                            If TargetParametric.IsPointInside(ClickDestinationPoint) Then
                                NewParametricFound = True
                                ' The side that lands inside sets ClockWise: False toward the
                                ' start point, True toward the end point.
                                ClockWise = False
                            Else
                                VertexComponent.GenerateFromStartPointEndPoint(IntersectionPoint, CarveComponent.EndPoint)
                                VertexComponent.Magnitude = ClickOffsetMagnitude
                                ClickDestinationPoint = VertexComponent.GetDestinationPoint(IntersectionPoint)
                                If TargetParametric.IsPointInside(ClickDestinationPoint) Then
                                    NewParametricFound = True
                                    ClockWise = True
                                End If
                            End If
                            ' The last probe point is kept even when neither side was inside.
                            NewParametricPoint = ClickDestinationPoint
                        End If
                        If NewParametricFound Then
                            Dim NewParametric As New GeneralShapeParametric(Me)
                            Dim CombinedComponents As New List(Of IComponent)
                            ' Tracing runs over this outline's components plus the target's
                            ' components reversed, starting from the probe point and the carving
                            ' component.
                            CombinedComponents.AddRange(Components)
                            CombinedComponents.AddRange(TargetParametric.GetReversedComponents)
                            NewParametric.Components.Clear()
                            NewParametric.Components.AddRange(GetComponentsFromOuterCalculationV2(CombinedComponents.ToArray(), NewParametricPoint, NewParametricPoint, CarveComponent, True, True, 0))

                            If NewParametric.Components.Count > 0 Then
                                ' After tracing, overlaps are removed, the components are sorted
                                ' clockwise and then simplified, and only then are locations
                                ' assigned and properties recalculated.
                                NewParametric.RemoveOverlappingComponents()
                                NewParametric.SortComponentsClockwise()

                                NewParametric.SimplifyComponents()
                                DrawingHelpers.AssignGenericComponentLocations(NewParametric.Components.ToArray)
                                NewParametric.RecalcuatePropertiesFromComponents()
                            End If
                            ' The child is added even if the trace produced no components.
                            ChildParametrics.Add(NewParametric)

                            ' Recording the child's vertices stops the same region from being
                            ' traced again from another intersection on its boundary.
                            For Each ipt As PointD In NewParametric.GetAllVerticies
                                IntersectVertexPoints.Add(ipt)
                            Next
                        Else
                            ' An intersection whose probes fell outside the target is recorded so
                            ' it is not probed again.
                            IntersectVertexPoints.Add(IntersectionPoint)
                        End If
                    End If
                Next

            Next
            LastComponent = Component
        Next
        ' The result is empty when no intersection led inside the target.
        Return ChildParametrics.ToArray
    End Function

#End Region
End Class
