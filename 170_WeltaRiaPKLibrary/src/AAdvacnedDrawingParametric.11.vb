' Adds region operations to the parametric drawing class, whose outline is the Components list of
' line and arc pieces. GetIntersectionObject clips each component of both shapes against the
' other, uses winding numbers to tell which endpoints lie inside, splits pieces at crossing
' points, and rebuilds the kept line segments and arcs on a clone. GetCarvedObject instead gathers
' vertex and crossing-point details for both outlines, keeps own points outside the other shape
' and foreign points inside this one, and rebuilds components from their component links; its
' ParamArray overload applies it once per argument. Both finish by sorting components clockwise,
' assigning generic locations and recalculating properties, while the GetFilledObject overloads
' supply a default fill point and flag before delegating.
Imports System.Drawing

Imports WeltaRia.SharedLibrary

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric

#Region "Drawing Specific Elements (Components)"

    ''' <summary>
    ''' The outline every operation in this region reads; results are built by clearing this list on
    ''' a clone and refilling it with clipped or rebuilt pieces.
    ''' </summary>
    Public Overridable Property Components As List(Of IComponent) Implements IAdvancedDrawingParametric.Components
#End Region

#Region "Advanced Drawing Prorperties"

    Public Overridable Property Radius As Double Implements IAdvancedDrawingParametric.Radius

    Public Overridable Property Shape As ExtendedShapes Implements IAdvancedDrawingParametric.Shape

#End Region

#Region "Intersection Analysis"
    ''' <summary>
    ''' Returns the intersection object between two shapes (Like a Venn diagram).
    ''' This method will return nothing if the provided object selected is not an advanced drawing parametric
    ''' </summary>
    ''' <param name="CompareParametric">The selected parametric to overlay on existing parametric</param>
    ''' <returns>An advacnec drawing parametric containing only the intersection shape</returns>  
    ''' <remarks>This is the intersection object between two shapes (Like a Venn diagram). Two selection intersecting objects are needed.</remarks>
    Public Function GetIntersectionObject(ByVal CompareParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Dim intersectionParametric As AAdvacnedDrawingParametric = Me.Clone()
        ' The overlap of two shapes is generally none of the predefined shapes, so the clone is
        ' marked NotSpecified and later rebuilt purely from its components.
        intersectionParametric.Shape = ExtendedShapes.NotSpecified
        ' The clone keeps this object's other settings, but its geometry starts empty and only
        ' clipped pieces from the two passes below are added.
        intersectionParametric.Components.Clear()

        ' First pass: clip each of this object's components against CompareParametric's outline,
        ' keeping only the parts that lie inside it.
        For Each component In Components
            Dim tempPoints As New List(Of PointD)
            ' A nonzero winding number means the endpoint lies inside the other outline; an
            ' endpoint outside contributes no point, so a piece starting outside begins at its
            ' first crossing.
            Dim startWindingNumber As Integer = MathHelpers.GetWindingNumber(component.StartPoint, CompareParametric.GetAllPoints().ToArray())
            Dim endWindingNumber As Integer = MathHelpers.GetWindingNumber(component.EndPoint, CompareParametric.GetAllPoints().ToArray())

            ' The start point goes in first so the list reads start, crossings, end, which the
            ' segment pairing below relies on.
            If startWindingNumber <> 0 Then
                tempPoints.Add(component.StartPoint)
            End If

            ' An intersection point within 0.001 of an endpoint that is already being kept is
            ' skipped, otherwise that endpoint would appear twice and yield a zero-length piece.
            For Each intersectionPoint In component.GetIntersectionPoints(CompareParametric.Components.ToArray())
                If Not (((Math.Abs(intersectionPoint.X - component.StartPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - component.StartPoint.Y) < 0.001)) And startWindingNumber <> 0) And _
                   Not (((Math.Abs(intersectionPoint.X - component.EndPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - component.EndPoint.Y) < 0.001)) And endWindingNumber <> 0) Then
                    ' Crossings closer than 0.001 to an already collected point are also dropped,
                    ' so tangent or repeated hits do not create extra tiny segments.
                    Dim alreadyAdded As Boolean = False
                    For Each tempPoint In tempPoints
                        If (Math.Abs(intersectionPoint.X - tempPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - tempPoint.Y) < 0.001) Then
                            alreadyAdded = True
                            Exit For
                        End If
                    Next
                    If alreadyAdded = False Then
                        tempPoints.Add(intersectionPoint)
                    End If
                End If
            Next

            ' The end point is appended last, after all crossings, to close the ordered list.
            If endWindingNumber <> 0 Then
                tempPoints.Add(component.EndPoint)
            End If

            ' Only Line and Radius components are rebuilt; a component of any other type
            ' contributes nothing to the result.
            Select Case component.ComponentType
                Case ComponentTypes.Line
                    ' Consecutive points form segments: for a line whose start is inside and which
                    ' crosses the other outline once at P, the list is [start, P] and one segment
                    ' start to P is produced. With fewer than two points the loop does not run.
                    For index As Integer = 0 To tempPoints.Count - 2
                        ' Copying the original line keeps its non-geometric properties; only the
                        ' two endpoints are replaced.
                        Dim tempLine As New LineComponent(CType(component, LineComponent))
                        tempLine.StartPoint = tempPoints(index)
                        tempLine.EndPoint = tempPoints(index + 1)
                        Dim validate As Boolean = True
                        ' Exact coordinate equality is used here, so a degenerate segment is
                        ' discarded only when its endpoints match exactly.
                        If tempLine.StartPoint.X = tempLine.EndPoint.X And tempLine.StartPoint.Y = tempLine.EndPoint.Y Then
                            validate = False
                        End If

                        ' A segment already in the result with the same ends, in either direction
                        ' and within 0.001, is not added again; this matters when both shapes
                        ' share an edge, since the second pass would otherwise repeat it.
                        For Each tempComp In intersectionParametric.Components
                            If ((Math.Abs(tempLine.StartPoint.X - tempComp.StartPoint.X) < 0.001) And (Math.Abs(tempLine.StartPoint.Y - tempComp.StartPoint.Y) < 0.001)) And ((Math.Abs(tempLine.EndPoint.X - tempComp.EndPoint.X) < 0.001) And (Math.Abs(tempLine.EndPoint.Y - tempComp.EndPoint.Y) < 0.001)) Or _
                               ((Math.Abs(tempLine.StartPoint.X - tempComp.EndPoint.X) < 0.001) And (Math.Abs(tempLine.StartPoint.Y - tempComp.EndPoint.Y) < 0.001)) And ((Math.Abs(tempLine.EndPoint.X - tempComp.StartPoint.X) < 0.001) And (Math.Abs(tempLine.EndPoint.Y - tempComp.StartPoint.Y) < 0.001)) Then
                                validate = False
                                Exit For
                            End If
                        Next

                        If validate Then
                            intersectionParametric.Components.Add(tempLine)
                        End If

                    Next
                ' An arc needs at least a start and an end inside or on the other outline to
                ' produce a clipped arc.
                Case ComponentTypes.Radius
                    If tempPoints.Count >= 2 Then
                        Dim tempRadius As New RadiusComponent(CType(component, RadiusComponent))
                        ' Sorting clockwise around the arc's centre puts the extreme points first
                        ' and last; only those two are used, so crossings in between do not split
                        ' the arc into several pieces.
                        tempPoints = New List(Of PointD)(MathHelpers.GetSortedPointsClockwise(tempRadius.CenterPoint, tempPoints.ToArray()))
                        ' The arc is recomputed through the first and last sorted points while
                        ' keeping its original radius.
                        tempRadius.CalculateFromStartPointEndPointRadius(tempPoints(0), tempPoints(tempPoints.Count - 1), tempRadius.Radius)
                        ' When the original arc had a positive sweep, start and end angles are
                        ' swapped so the rebuilt arc runs in the same direction as the source arc.
                        If CType(component, RadiusComponent).SweepAngle > 0 Then
                            Dim tempAngle As Double = tempRadius.StartAngle
                            tempRadius.StartAngle = tempRadius.EndAngle
                            tempRadius.EndAngle = tempAngle

                            ' Angles are then normalised at the 0/2π seam: after a swap, a start
                            ' near 0 becomes 2π and an end near 2π becomes 0. For example, start 0
                            ' and end 1.57 become start 6.283 and end 1.57. Both branches apply
                            ' the same rule.
                            If tempRadius.SweepAngle < 0 Then
                                If Math.Abs(tempRadius.StartAngle) < 0.0001 Then
                                    tempRadius.StartAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.EndAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.EndAngle = 0
                                End If
                            Else
                                If Math.Abs(tempRadius.StartAngle) < 0.0001 Then
                                    tempRadius.StartAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.EndAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.EndAngle = 0
                                End If
                            End If
                        Else
                            ' Without a swap the opposite seam rule applies: a start near 2π
                            ' becomes 0 and an end near 0 becomes 2π, so an arc ending at 0 is
                            ' expressed as ending at a full turn.
                            If tempRadius.SweepAngle > 0 Then
                                If Math.Abs(tempRadius.StartAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.StartAngle = 0
                                End If

                                If Math.Abs(tempRadius.EndAngle) < 0.0001 Then
                                    tempRadius.EndAngle = 6.283185307179586
                                End If
                            Else
                                If Math.Abs(tempRadius.EndAngle) < 0.0001 Then
                                    tempRadius.EndAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.StartAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.StartAngle = 0
                                End If
                            End If
                        End If
                        Dim validate As Boolean = True
                        If validate Then
                            intersectionParametric.Components.Add(tempRadius)
                        End If
                    End If
            End Select
        Next

        ' Second pass: the same clipping is applied to CompareParametric's components against this
        ' object's outline, so the overlap region is bounded by pieces from both shapes.
        For Each component In CompareParametric.Components
            Dim tempPoints As New List(Of PointD)
            ' The winding numbers here test against this object's points, which mirrors the first
            ' pass.
            Dim startWindingNumber As Integer = MathHelpers.GetWindingNumber(component.StartPoint, GetAllPoints().ToArray())
            Dim endWindingNumber As Integer = MathHelpers.GetWindingNumber(component.EndPoint, GetAllPoints().ToArray())

            If startWindingNumber <> 0 Then
                tempPoints.Add(component.StartPoint)
            End If

            ' Crossings are taken against this object's components; the same 0.001 endpoint and
            ' duplicate filters apply.
            For Each intersectionPoint In component.GetIntersectionPoints(Components.ToArray())
                If Not (((Math.Abs(intersectionPoint.X - component.StartPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - component.StartPoint.Y) < 0.001)) And startWindingNumber <> 0) And _
                   Not (((Math.Abs(intersectionPoint.X - component.EndPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - component.EndPoint.Y) < 0.001)) And endWindingNumber <> 0) Then
                    Dim alreadyAdded As Boolean = False
                    For Each tempPoint In tempPoints
                        If (Math.Abs(intersectionPoint.X - tempPoint.X) < 0.001) And (Math.Abs(intersectionPoint.Y - tempPoint.Y) < 0.001) Then
                            alreadyAdded = True
                            Exit For
                        End If
                    Next
                    If alreadyAdded = False Then
                        tempPoints.Add(intersectionPoint)
                    End If
                End If
            Next

            If endWindingNumber <> 0 Then
                tempPoints.Add(component.EndPoint)
            End If

            Select Case component.ComponentType
                Case ComponentTypes.Line
                    ' Each consecutive pair becomes a segment, so three kept points A, B, C give
                    ' A-B and B-C; the duplicate check below also compares against segments added
                    ' in the first pass.
                    For index As Integer = 0 To tempPoints.Count - 2
                        Dim tempLine As New LineComponent(CType(component, LineComponent))
                        tempLine.StartPoint = tempPoints(index)
                        tempLine.EndPoint = tempPoints(index + 1)
                        Dim validate As Boolean = True
                        ' Zero-length segments are dropped by exact comparison, as in the first
                        ' pass.
                        If tempLine.StartPoint.X = tempLine.EndPoint.X And tempLine.StartPoint.Y = tempLine.EndPoint.Y Then
                            validate = False
                        End If

                        ' Edges that both shapes share were already added by the first pass and
                        ' are skipped here by matching endpoints in either direction.
                        For Each tempComp In intersectionParametric.Components
                            If ((Math.Abs(tempLine.StartPoint.X - tempComp.StartPoint.X) < 0.001) And (Math.Abs(tempLine.StartPoint.Y - tempComp.StartPoint.Y) < 0.001)) And ((Math.Abs(tempLine.EndPoint.X - tempComp.EndPoint.X) < 0.001) And (Math.Abs(tempLine.EndPoint.Y - tempComp.EndPoint.Y) < 0.001)) Or _
                               ((Math.Abs(tempLine.StartPoint.X - tempComp.EndPoint.X) < 0.001) And (Math.Abs(tempLine.StartPoint.Y - tempComp.EndPoint.Y) < 0.001)) And ((Math.Abs(tempLine.EndPoint.X - tempComp.StartPoint.X) < 0.001) And (Math.Abs(tempLine.EndPoint.Y - tempComp.StartPoint.Y) < 0.001)) Then
                                validate = False
                                Exit For
                            End If
                        Next

                        If validate Then
                            intersectionParametric.Components.Add(tempLine)
                        End If

                    Next
                Case ComponentTypes.Radius
                    ' Arcs of the other shape follow the same rule: fewer than two kept points
                    ' means the arc lies outside and is omitted.
                    If tempPoints.Count >= 2 Then
                        Dim tempRadius As New RadiusComponent(CType(component, RadiusComponent))
                        ' Only the first and last clockwise-sorted points bound the rebuilt arc.
                        tempPoints = New List(Of PointD)(MathHelpers.GetSortedPointsClockwise(tempRadius.CenterPoint, tempPoints.ToArray()))
                        tempRadius.CalculateFromStartPointEndPointRadius(tempPoints(0), tempPoints(tempPoints.Count - 1), tempRadius.Radius)
                        ' The swap and seam normalisation below match the first pass exactly, so
                        ' arcs from both shapes use the same angle conventions.
                        If CType(component, RadiusComponent).SweepAngle > 0 Then
                            Dim tempAngle As Double = tempRadius.StartAngle
                            tempRadius.StartAngle = tempRadius.EndAngle
                            tempRadius.EndAngle = tempAngle

                            If tempRadius.SweepAngle < 0 Then
                                If Math.Abs(tempRadius.StartAngle) < 0.0001 Then
                                    tempRadius.StartAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.EndAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.EndAngle = 0
                                End If
                            Else
                                If Math.Abs(tempRadius.StartAngle) < 0.0001 Then
                                    tempRadius.StartAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.EndAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.EndAngle = 0
                                End If
                            End If
                        Else
                            If tempRadius.SweepAngle > 0 Then
                                If Math.Abs(tempRadius.StartAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.StartAngle = 0
                                End If

                                If Math.Abs(tempRadius.EndAngle) < 0.0001 Then
                                    tempRadius.EndAngle = 6.283185307179586
                                End If
                            Else
                                If Math.Abs(tempRadius.EndAngle) < 0.0001 Then
                                    tempRadius.EndAngle = 6.283185307179586
                                End If
                                If Math.Abs(tempRadius.StartAngle - 6.283185307179586) < 0.0001 Then
                                    tempRadius.StartAngle = 0
                                End If
                            End If
                        End If
                        Dim validate As Boolean = True
                        If validate Then
                            intersectionParametric.Components.Add(tempRadius)
                        End If
                    End If
            End Select
        Next

        ' Finalising only runs when at least one piece survived: components are sorted clockwise,
        ' given generic locations, and the shape properties are recalculated from them, in that
        ' order.
        If intersectionParametric.Components.Count > 0 Then
            intersectionParametric.SortComponentsClockwise()
            DrawingHelpers.AssignGenericComponentLocations(intersectionParametric.Components.ToArray())
            intersectionParametric.RecalcuatePropertiesFromComponents()
            Return intersectionParametric
        End If

        ' Disjoint shapes yield Nothing rather than an empty parametric, so callers must check the
        ' result before using it.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns a new advanced drawing parametric not containing the intersection object between two shapes (Like a Venn) 
    ''' </summary>
    ''' <param name="CompairParametrics">The selected parametrics to overlay on existing parametric</param>
    ''' <returns>An advacnec drawing parametric with the overlapped objects carved out</returns>  
    ''' <remarks>For this command to work correctly, the two objects need to be intersecting.</remarks>  
    Public Function GetCarvedObject(ByVal ParamArray CompairParametrics As AAdvacnedDrawingParametric()) As AAdvacnedDrawingParametric
        ' Working on a clone leaves this object unchanged. When no arguments are passed, the
        ' clone's components are cleared, so the result is an empty outline rather than a copy.
        Dim overlayParameteric As AAdvacnedDrawingParametric = Me.Clone()
        If CompairParametrics.Length = 0 Then overlayParameteric.Components.Clear()
        For Each compareParametric In CompairParametrics
            ' Each carve starts from the previous result, so A.GetCarvedObject(B, C) gives (A
            ' minus B) minus C. The single-argument call resolves to the non-ParamArray overload,
            ' so this does not recurse.
            overlayParameteric.CopyFromExisting(overlayParameteric.GetCarvedObject(compareParametric))
        Next

        Return overlayParameteric

    End Function
    ''' <summary>
    ''' Returns a new advanced drawing parametric with the overlapped objects subtracted from existing
    ''' </summary>
    ''' <param name="CompairParametric">The selected parametric to overlay on existing parametric</param>
    ''' <returns>The polygon composing a new polygon</returns>  
    ''' <remarks>For this command to work correctly, the two objects need to be intersecting.</remarks>  
    Public Function GetCarvedObject(ByVal CompairParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        ' The four lists hold this object's vertices, the other object's (foreign) vertices, new
        ' crossing points, and the points selected to build the carved outline.
        Dim intersectionPoints As List(Of ExtendedPointDetails)
        Dim mivertexDetails As List(Of ExtendedPointDetails)
        Dim fpvertexDetails As List(Of ExtendedPointDetails)
        Dim otvertexDetails As List(Of ExtendedPointDetails)
        ' The result starts as an empty clone. If the outlines never cross, this empty clone is
        ' returned rather than Nothing, so carving with a disjoint shape yields an outline with no
        ' components.
        Dim overlayParameteric As AAdvacnedDrawingParametric = Me.Clone()
        overlayParameteric.Components.Clear()

        mivertexDetails = New List(Of ExtendedPointDetails)
        fpvertexDetails = New List(Of ExtendedPointDetails)
        intersectionPoints = New List(Of ExtendedPointDetails)
        otvertexDetails = New List(Of ExtendedPointDetails)

        ' Each distinct vertex of this object (duplicates within 0.001 skipped) is recorded with
        ' links to every own component it lies on; these links are what later turn points back
        ' into components.
        For Each point In GetAllVerticies()
            Dim alredyAdded As Boolean = False
            For Each vertexDetail In mivertexDetails
                If ((Math.Abs(point.X - vertexDetail.SourcePoint.X) < 0.001) And (Math.Abs(point.Y - vertexDetail.SourcePoint.Y) < 0.001)) Then
                    alredyAdded = True
                    Exit For
                End If
            Next

            If alredyAdded = False Then
                Dim newvertexDetail As New ExtendedPointDetails(point)
                For Each comp In Components
                    If comp.IsPointOnLine(newvertexDetail.SourcePoint) Then
                        newvertexDetail.LinkedComponents.Add(New PolygonComponentParing(Me, comp)) 'Add the linked components
                    End If
                Next
                newvertexDetail.IsVertex = True

                mivertexDetails.Add(newvertexDetail)
            End If
        Next

        ' The other object's vertices are recorded the same way, linked to its own components and
        ' flagged IsForeignPoint so they can be told apart from this object's vertices.
        For Each point In CompairParametric.GetAllVerticies()
            Dim alredyAdded As Boolean = False
            For Each vertexDetail In fpvertexDetails
                If ((Math.Abs(point.X - vertexDetail.SourcePoint.X) < 0.001) And (Math.Abs(point.Y - vertexDetail.SourcePoint.Y) < 0.001)) Then
                    alredyAdded = True
                    Exit For
                End If
            Next

            If alredyAdded = False Then
                Dim newvertexDetail As New ExtendedPointDetails(point)
                For Each comp In CompairParametric.Components
                    If comp.IsPointOnLine(newvertexDetail.SourcePoint) Then
                        newvertexDetail.LinkedComponents.Add(New PolygonComponentParing(CompairParametric, comp)) 'Add the linked components
                    End If
                Next
                newvertexDetail.IsVertex = True
                newvertexDetail.IsForeignPoint = True
                fpvertexDetails.Add(newvertexDetail)
            End If
        Next

        ' The crossing points between the two outlines drive the rest of the method; with none,
        ' the carve is skipped entirely.
        Dim points As List(Of PointD) = GetIntersectionPoints(CompairParametric)
        If points.Count > 0 Then
            For Each point In points
                Dim alreadyAdded As Boolean = False
                Dim porfoundAdded As Boolean = False
                Dim tempvertexDetailsList As List(Of ExtendedPointDetails) = Nothing
                Dim templocationIndex As Integer = 0
                Dim tempmivertexDetailsList As List(Of ExtendedPointDetails) = Nothing
                Dim tempfpLocationIndex As Integer = 0
                ' A crossing already recorded as an intersection point, within 0.001, is ignored
                ' so each crossing is handled once.
                For Each vertexDetail In intersectionPoints
                    If ((Math.Abs(point.X - vertexDetail.SourcePoint.X) < 0.001) And (Math.Abs(point.Y - vertexDetail.SourcePoint.Y) < 0.001)) Then
                        alreadyAdded = True
                        Exit For
                    End If
                Next

                ' Checks whether the crossing coincides with an existing own vertex and remembers
                ' its position, so that vertex can be upgraded instead of duplicated.
                For Each vertexDetail In mivertexDetails
                    If ((Math.Abs(point.X - vertexDetail.SourcePoint.X) < 0.001) And (Math.Abs(point.Y - vertexDetail.SourcePoint.Y) < 0.001)) Then
                        porfoundAdded = True
                        tempvertexDetailsList = mivertexDetails
                        templocationIndex = tempvertexDetailsList.IndexOf(vertexDetail)
                        Exit For
                    End If
                Next

                ' The same check is made against foreign vertices; a crossing can match an own
                ' vertex and a foreign vertex at the same time, and both are then updated.
                For Each vertexDetail In fpvertexDetails
                    If ((Math.Abs(point.X - vertexDetail.SourcePoint.X) < 0.001) And (Math.Abs(point.Y - vertexDetail.SourcePoint.Y) < 0.001)) Then
                        porfoundAdded = True
                        tempmivertexDetailsList = fpvertexDetails
                        tempfpLocationIndex = tempmivertexDetailsList.IndexOf(vertexDetail)
                        Exit For
                    End If
                Next

                If alreadyAdded = False Then
                    ' A crossing that is not already a vertex becomes a new intersection detail
                    ' linked to every component of either shape that passes through it.
                    If porfoundAdded = False Then
                        Dim newvertexDetail As New ExtendedPointDetails(point)
                        For Each comp In Components
                            If comp.IsPointOnLine(newvertexDetail.SourcePoint) Then
                                newvertexDetail.LinkedComponents.Add(New PolygonComponentParing(Me, comp)) 'Add the linked components
                            End If
                        Next
                        For Each comp In CompairParametric.Components
                            If comp.IsPointOnLine(newvertexDetail.SourcePoint) Then
                                newvertexDetail.LinkedComponents.Add(New PolygonComponentParing(CompairParametric, comp)) 'Add the linked components
                            End If
                        Next
                        newvertexDetail.IsIntersectionPoint = True
                        intersectionPoints.Add(newvertexDetail)
                    Else
                        ' A crossing at an existing own vertex marks that vertex as an
                        ' intersection and adds links to components of both shapes, using Contains
                        ' to avoid repeating a pairing already present.
                        If Not IsNothing(tempvertexDetailsList) Then
                            Dim vertexDetail As ExtendedPointDetails = tempvertexDetailsList(templocationIndex)
                            vertexDetail.IsIntersectionPoint = True
                            For Each comp In Components
                                If comp.IsPointOnLine(vertexDetail.SourcePoint) Then
                                    Dim tempComponentParing As New PolygonComponentParing(Me, comp)
                                    If Not vertexDetail.LinkedComponents.Contains(tempComponentParing) Then
                                        vertexDetail.LinkedComponents.Add(tempComponentParing)
                                    End If
                                End If
                            Next
                            For Each comp In CompairParametric.Components
                                If comp.IsPointOnLine(vertexDetail.SourcePoint) Then
                                    Dim tempComponentParing As New PolygonComponentParing(CompairParametric, comp)
                                    If Not vertexDetail.LinkedComponents.Contains(tempComponentParing) Then
                                        vertexDetail.LinkedComponents.Add(tempComponentParing)
                                    End If
                                End If
                            Next
                            ' The updated detail is written back into its slot, so the list entry
                            ' stays current whether ExtendedPointDetails is a class or a
                            ' structure.
                            tempvertexDetailsList(templocationIndex) = vertexDetail
                        End If

                        ' Foreign vertices that coincide with a crossing receive the same upgrade
                        ' and link merging as own vertices.
                        If Not IsNothing(tempmivertexDetailsList) Then
                            Dim vertexDetail As ExtendedPointDetails = tempmivertexDetailsList(tempfpLocationIndex)
                            vertexDetail.IsIntersectionPoint = True
                            For Each comp In Components
                                If comp.IsPointOnLine(vertexDetail.SourcePoint) Then
                                    Dim tempComponentParing As New PolygonComponentParing(Me, comp)
                                    If Not vertexDetail.LinkedComponents.Contains(tempComponentParing) Then
                                        vertexDetail.LinkedComponents.Add(tempComponentParing)
                                    End If
                                End If
                            Next
                            For Each comp In CompairParametric.Components
                                If comp.IsPointOnLine(vertexDetail.SourcePoint) Then
                                    Dim tempComponentParing As New PolygonComponentParing(CompairParametric, comp)
                                    If Not vertexDetail.LinkedComponents.Contains(tempComponentParing) Then
                                        vertexDetail.LinkedComponents.Add(tempComponentParing)
                                    End If
                                End If
                            Next
                            tempmivertexDetailsList(tempfpLocationIndex) = vertexDetail
                        End If
                    End If
                End If
            Next

            'mivertexDetails and fpvertexDetails lists are being used to get the carved points, the next loops are chunk loop for points outside of the current object context
            For Each fpPoint In mivertexDetails
                ' An own vertex is kept only if it lies on none of the other shape's components,
                ' has an even crossing number against the other outline (so it is outside), and is
                ' not a crossing; for example, a square's corner inside a cutting circle is
                ' dropped.
                Dim outsidePoint = False
                For Each othercomp In CompairParametric.Components
                    If othercomp.IsPointOnLine(fpPoint.SourcePoint) Then
                        outsidePoint = True
                        Exit For
                    End If
                Next
                If (outsidePoint = False) And (MathHelpers.GetCrossingNumber(fpPoint.SourcePoint, CompairParametric.GetAllPoints().ToArray()) Mod 2 = 0) Then
                    If fpPoint.IsIntersectionPoint = False Then
                        otvertexDetails.Add(fpPoint)
                    End If
                End If
            Next

            ' Foreign vertices lying strictly inside this object (odd crossing number, not on any
            ' own component) are kept because they trace the cut edge. A foreign vertex that is a
            ' crossing with fewer than four links is also kept.
            For Each fpPoint In fpvertexDetails
                Dim outsidePoint = False
                For Each comp In Components
                    If comp.IsPointOnLine(fpPoint.SourcePoint) Then
                        outsidePoint = True
                        Exit For
                    End If
                Next
                If (outsidePoint = False) And (MathHelpers.GetCrossingNumber(fpPoint.SourcePoint, GetAllPoints().ToArray()) Mod 2 <> 0) Then
                    otvertexDetails.Add(fpPoint)
                ElseIf (fpPoint.IsIntersectionPoint = True) And fpPoint.LinkedComponents.Count < 4 Then
                    otvertexDetails.Add(fpPoint)
                End If
            Next

            ' Every crossing is added to the output. A crossing that coincides with a foreign
            ' vertex is merged into that vertex instead: it is removed if already present, takes
            ' the crossing's flag and links, then is added once.
            For Each ipPoint In intersectionPoints
                Dim foreignPointAdded As Boolean = False
                Dim foundPointDetail As ExtendedPointDetails = Nothing
                For Each fpPoint In fpvertexDetails
                    If ((Math.Abs(ipPoint.SourcePoint.X - fpPoint.SourcePoint.X) < 0.001) And (Math.Abs(ipPoint.SourcePoint.Y - fpPoint.SourcePoint.Y) < 0.001)) Then
                        foreignPointAdded = True
                        foundPointDetail = fpPoint
                        Exit For
                    End If
                Next
                If foreignPointAdded = False Then
                    otvertexDetails.Add(ipPoint)
                Else
                    otvertexDetails.Remove(foundPointDetail)
                    foundPointDetail.IsIntersectionPoint = ipPoint.IsIntersectionPoint
                    For Each comp In ipPoint.LinkedComponents
                        If foundPointDetail.LinkedComponents.Contains(comp) = False Then
                            foundPointDetail.LinkedComponents.Add(comp)
                        End If
                    Next
                    otvertexDetails.Add(foundPointDetail)
                End If
            Next

            ' The kept points and their component links are turned back into components, forming
            ' the carved outline.
            overlayParameteric.Components.AddRange(GetComponentsFromParings(otvertexDetails))

            ' Finalisation runs only when components were produced; here generic locations are
            ' assigned before the clockwise sort, the reverse of the order used for the
            ' intersection result.
            If overlayParameteric.Components.Count > 0 Then
                DrawingHelpers.AssignGenericComponentLocations(overlayParameteric.Components.ToArray())
                overlayParameteric.SortComponentsClockwise()
                overlayParameteric.RecalcuatePropertiesFromComponents()
            End If
        End If

        Return overlayParameteric
    End Function

    ''' <summary>
    ''' Gets All filled space of a selection polygon
    ''' </summary>
    ''' <param name="CompairComponents">The Component bounding the shape</param>
    ''' <returns>A masking shape used in Carving, Erasing, Transparency Masking</returns>
    ''' <remarks>This gets the smallest filled area in the current context. IE a cirle centwd within a square</remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent) As AAdvacnedDrawingParametric
        ' With no components of its own there is no default fill point and Nothing is returned;
        ' otherwise the start point of the first component is used as the fill source.
        If Components.Count > 0 Then
            Return GetFilledObject(CompairComponents, Components(0).StartPoint)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Gets the filled space at the defined point
    ''' </summary>
    ''' <param name="CompairComponents">The Component bounding the shape</param>
    ''' <returns>A masking shape used in Carving, Erasing, Transparency Masking</returns>
    ''' <remarks>This gets the area in context</remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD) As AAdvacnedDrawingParametric
        ' Delegates to the three-argument overload, always passing True for its final flag.
        Return GetFilledObject(CompairComponents, FillSource, True)
    End Function
#End Region


End Class
