' Derives cleaned outlines from a shape's line and arc components. GetOuterComponentsADP walks the
' outer boundary from the bottom-left vertex and returns the result as a new
' GeneralShapeParametric, leaving this object unchanged. At each step it cuts the current
' component at its nearest meeting point with another component, then turns onto the candidate
' with the smallest turning measure. GetPerimeterComponentsADP instead edits this object's own
' Components in a fixed order: split lines where other lines meet them, drop matching pieces,
' rejoin what remains end to end, then sort and recalculate. The helpers share no state other than
' the Components list.
Imports System.Xml.Serialization
Imports ZALDETIA.SharedLibrary
Imports System.Collections.Generic
Imports ZALDETIA.Interface

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric

#Region "  Overrride Methods - "

#Region "Constrained"
    ''' <summary>
    ''' Returns a new shape and never alters Me.Components: every piece it emits is a copy, reversal
    ''' or trimmed copy of an existing component. Post-processing on the new shape runs even when
    ''' the walk produced nothing.
    ''' </summary>
    Public Function GetOuterComponentsADP() As AAdvacnedDrawingParametric
        Dim oGSP As New GeneralShapeParametric
        ' The walk has to begin at a vertex that lies on the outer boundary. Components touching
        ' this point are the only candidates for the first step.
        Dim oBottomLeftPoint As PointD = SharedLibrary.DrawingHelpers.GetBottomLeftPoint(Me.GetAllVerticies)

        ' Maps each start-point copy back to the component in Me.Components it came from.
        ' lOuterComponents needs the original so the Contains test at the candidate scan can
        ' recognise it.
        Dim lStartToComponentMap As New Dictionary(Of IComponent, IComponent)
        Dim lStartPointComponents As New List(Of IComponent)

        ' With two components or fewer, the walk is skipped and the components are copied
        ' unchanged, as in the Else branch below.
        If Me.Components.Count > 2 Then
            For Each oComponent In Me.Components
                Dim bStartPointsSame As Boolean = False
                Dim bReverseComponent As Boolean = False

                ' A component that ends at the bottom-left point is reversed, so every collected
                ' copy starts at that point and its direction can be compared with the others.
                If SharedLibrary.MathHelpers.PointsAreEqual(oComponent.StartPoint, oBottomLeftPoint) Then
                    bStartPointsSame = True
                ElseIf SharedLibrary.MathHelpers.PointsAreEqual(oComponent.EndPoint, oBottomLeftPoint) Then
                    bStartPointsSame = True
                    bReverseComponent = True
                End If

                If bStartPointsSame Then

                    Select Case oComponent.ComponentType
                        Case ComponentTypes.Line
                            Dim oLine As LineComponent = oComponent
                            If bReverseComponent Then
                                'we are returning a reverse so we get both start point components
                                lStartPointComponents.Add(oLine.GenerateReverseLine)
                            Else
                                lStartPointComponents.Add(New LineComponent(oLine))
                            End If
                        Case ComponentTypes.Radius
                            Dim oRadius As RadiusComponent = oComponent
                            If bReverseComponent Then
                                'we are returning a reverse so we get both start point components
                                lStartPointComponents.Add(oRadius.GenerateReverseLine)
                            Else
                                lStartPointComponents.Add(New RadiusComponent(oRadius))
                            End If
                    End Select

                    ' Maps the copy added just above to its original.
                    lStartToComponentMap.Add(lStartPointComponents(lStartPointComponents.Count - 1), oComponent)
                End If
            Next

            'we have figured out the initial start point component. Assume the component with the greatest direction is the exterior component
            'Get the initial exterioir component 
            Dim dMaxDirection As Double = Double.MinValue
            ' Stays Nothing when no component touches the bottom-left point. The walk is then
            ' skipped and oGSP is left empty.
            Dim oInitialStartPointComponent As IComponent = Nothing

            ' Picks the copy whose start-to-end Direction is largest. For example, with copies of
            ' Direction 0 and 1.5708, the 1.5708 one becomes the first boundary component.
            For Each oComp As IComponent In lStartPointComponents
                Dim oVec As New VectorComponent
                oVec.GenerateFromStartPointEndPoint(oComp.StartPoint, oComp.EndPoint)

                If oVec.Direction > dMaxDirection Then
                    dMaxDirection = oVec.Direction
                    oInitialStartPointComponent = oComp
                End If
            Next

            If oInitialStartPointComponent IsNot Nothing Then
                'We have found the first exterior component, now we are going to seqentially loop through and find all the exterior components
                Dim bDone As Boolean = False
                Dim oStartPointComponent As IComponent = oInitialStartPointComponent
                Dim lOuterComponents As New List(Of IComponent)
                ' Holds only the original of the first component and is never added to later. The
                ' candidate scan therefore excludes just that one component, and the
                ' 1000-component cap at the end of the loop bounds the walk.
                lOuterComponents.Add(lStartToComponentMap(oInitialStartPointComponent))

                Do Until bDone = True
                    ' Assumes the walk has finished unless a next component is found. Finding one
                    ' resets this to False.
                    bDone = True

                    Dim oVectorToBottomLeftPoint As New VectorComponent
                    ' Despite its name, this is the current component's own start-to-end vector.
                    ' Its Magnitude is the full length of the current piece.
                    oVectorToBottomLeftPoint.GenerateFromStartPointEndPoint(oStartPointComponent.StartPoint, oStartPointComponent.EndPoint)
                    ''Assume Clockwise
                    Dim oVectorToComponentEndPoint As New VectorComponent
                    ' Reverse of the vector above, pointing from the current end back to its
                    ' start. Candidate directions are measured against it when choosing the turn.
                    oVectorToComponentEndPoint.GenerateFromStartPointEndPoint(oStartPointComponent.EndPoint, oStartPointComponent.StartPoint)

                    'we are going to find the largest angle that is less that 180 starting from oVectorToBottomLeftPoint

                    Dim lIntersectingComponents As New List(Of IComponent)
                    Dim lVectorsToIntersections As New List(Of Double)
                    Dim lIntersectionPoints As New List(Of PointD)
                    ' Groups candidates by their distance along the current component to where
                    ' they meet it. The distance is a Double used as an exact key, so only equal
                    ' values share an entry.
                    Dim dVectorsToIntersectionsMap As New Dictionary(Of Double, List(Of IComponent))
                    ' Keeps the first meeting point recorded for each distance. A later candidate
                    ' at the same distance does not replace it.
                    Dim dIntersectionPointVectors As New Dictionary(Of Double, PointD)
                    For Each oComponent In Me.Components
                        If Not lOuterComponents.Contains(oComponent) Then

                            ' Computed for every candidate, but read only by the last branch,
                            ' where a component crosses the current one part-way.
                            Dim lIntersetionPoints As List(Of PointD) = oComponent.GetIntersectionPoints(oStartPointComponent)

                            ' Candidates that share the current component's start point are
                            ' skipped, which keeps the walk from turning back to where the current
                            ' piece began.
                            If SharedLibrary.MathHelpers.PointsAreEqual(oStartPointComponent.StartPoint, oComponent.StartPoint) Then
                                Continue For

                            ElseIf SharedLibrary.MathHelpers.PointsAreEqual(oStartPointComponent.StartPoint, oComponent.EndPoint) Then
                                Continue For

                            ElseIf SharedLibrary.MathHelpers.PointsAreEqual(oStartPointComponent.EndPoint, oComponent.StartPoint) Then

                                'we need to add the entire existing component to the list. its end points are the intersection 
                                Select Case oComponent.ComponentType
                                    Case ComponentTypes.Line
                                        ' The candidate starts where the current component ends,
                                        ' so it is kept whole with its own direction. The distance
                                        ' recorded is the current component's full length.
                                        lIntersectingComponents.Add(New LineComponent(oComponent))
                                    Case ComponentTypes.Radius
                                        lIntersectingComponents.Add(New RadiusComponent(oComponent))
                                End Select

                                Dim oVectorToIntersect As New VectorComponent
                                oVectorToIntersect.GenerateFromStartPointEndPoint(oStartPointComponent.StartPoint, oStartPointComponent.EndPoint)
                                ' Distance is the full length of the current component, because
                                ' the meeting point is its end point.
                                lVectorsToIntersections.Add(oVectorToIntersect.Magnitude)
                                lIntersectionPoints.Add(oStartPointComponent.EndPoint)

                                If dVectorsToIntersectionsMap.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then


                                    dVectorsToIntersectionsMap(lVectorsToIntersections(lVectorsToIntersections.Count - 1)).Add(lIntersectingComponents(lIntersectingComponents.Count - 1))
                                Else
                                    dVectorsToIntersectionsMap.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), New List(Of IComponent)({lIntersectingComponents(lIntersectingComponents.Count - 1)}))
                                End If

                                If Not dIntersectionPointVectors.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then
                                    dIntersectionPointVectors.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), lIntersectionPoints(lIntersectionPoints.Count - 1))
                                End If

                            ElseIf SharedLibrary.MathHelpers.PointsAreEqual(oStartPointComponent.EndPoint, oComponent.EndPoint) Then
                                'we need to add the reverse of this component
                                Select Case oComponent.ComponentType
                                    Case ComponentTypes.Line
                                        ' The candidate ends at the current component's end, so it
                                        ' is reversed to make it leave the meeting point like
                                        ' every other candidate.
                                        lIntersectingComponents.Add(CType(oComponent, LineComponent).GenerateReverseLine)
                                    Case ComponentTypes.Radius
                                        lIntersectingComponents.Add(CType(oComponent, RadiusComponent).GenerateReverseLine)
                                End Select

                                Dim oVectorToIntersect As New VectorComponent
                                oVectorToIntersect.GenerateFromStartPointEndPoint(oStartPointComponent.StartPoint, oStartPointComponent.EndPoint)
                                lVectorsToIntersections.Add(oVectorToIntersect.Magnitude)
                                lIntersectionPoints.Add(oStartPointComponent.EndPoint)

                                If dVectorsToIntersectionsMap.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then
                                    dVectorsToIntersectionsMap(lVectorsToIntersections(lVectorsToIntersections.Count - 1)).Add(lIntersectingComponents(lIntersectingComponents.Count - 1))
                                Else
                                    dVectorsToIntersectionsMap.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), New List(Of IComponent)({lIntersectingComponents(lIntersectingComponents.Count - 1)}))
                                End If

                                If Not dIntersectionPointVectors.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then
                                    dIntersectionPointVectors.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), lIntersectionPoints(lIntersectionPoints.Count - 1))
                                End If

                            ElseIf lIntersetionPoints.Count > 0 AndAlso Not SharedLibrary.MathHelpers.PointsAreEqual(oStartPointComponent.StartPoint, lIntersetionPoints(0)) Then
                                ' Turns False when either half of the split is too short to keep,
                                ' so only one piece is filed under this distance.
                                Dim bAddBoth As Boolean = True

                                'we need to break it up into two components
                                Select Case oComponent.ComponentType
                                    Case ComponentTypes.Line
                                        ' The candidate is split at the intersection into two
                                        ' pieces. Both pieces start at that point, one running
                                        ' back to the original start and one to the original end,
                                        ' so either can be taken as the next step.
                                        Dim oSecondLine As New LineComponent(oComponent)
                                        oSecondLine.StartPoint = lIntersetionPoints(0)
                                        oSecondLine.EndPoint = oComponent.StartPoint

                                        ' A piece of 0.001 or less arises when the intersection
                                        ' sits on the candidate's own end point, and it is
                                        ' dropped.
                                        If oSecondLine.Length > 0.001 Then
                                            lIntersectingComponents.Add(oSecondLine)
                                        Else
                                            bAddBoth = False
                                        End If

                                        Dim oFirstLine As New LineComponent(oComponent)
                                        oFirstLine.StartPoint = lIntersetionPoints(0)
                                        oFirstLine.EndPoint = oComponent.EndPoint
                                        If oFirstLine.Length > 0.001 Then
                                            lIntersectingComponents.Add(oFirstLine)
                                        Else
                                            bAddBoth = False
                                        End If

                                    Case ComponentTypes.Radius
                                        Dim oSecondRadius As New RadiusComponent(oComponent)
                                        oSecondRadius.StartPoint = lIntersetionPoints(0)
                                        oSecondRadius.EndPoint = oComponent.StartPoint
                                        If oSecondRadius.Length > 0.001 Then
                                            lIntersectingComponents.Add(oSecondRadius)
                                        Else
                                            bAddBoth = False
                                        End If

                                        Dim oFirstRadius As New RadiusComponent(oComponent)
                                        oFirstRadius.StartPoint = lIntersetionPoints(0)
                                        oFirstRadius.EndPoint = oComponent.EndPoint
                                        If oFirstRadius.Length > 0.001 Then
                                            lIntersectingComponents.Add(oFirstRadius)
                                        Else
                                            bAddBoth = False
                                        End If

                                End Select

                                Dim oVectorToIntersect As New VectorComponent
                                ' Distance here runs from the current start to the crossing point
                                ' rather than to the current end, so nearer crossings sort first.
                                oVectorToIntersect.GenerateFromStartPointEndPoint(oStartPointComponent.StartPoint, lIntersetionPoints(0))
                                lVectorsToIntersections.Add(oVectorToIntersect.Magnitude)
                                lIntersectionPoints.Add(lIntersetionPoints(0))

                                ' Files the last piece added and, when both halves were kept, the
                                ' one added just before it, under the same distance.
                                If dVectorsToIntersectionsMap.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then
                                    dVectorsToIntersectionsMap(lVectorsToIntersections(lVectorsToIntersections.Count - 1)).Add(lIntersectingComponents(lIntersectingComponents.Count - 1))
                                    If bAddBoth Then
                                        dVectorsToIntersectionsMap(lVectorsToIntersections(lVectorsToIntersections.Count - 1)).Add(lIntersectingComponents(lIntersectingComponents.Count - 2))
                                    End If
                                Else
                                    If bAddBoth Then
                                        dVectorsToIntersectionsMap.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), New List(Of IComponent)({lIntersectingComponents(lIntersectingComponents.Count - 1), lIntersectingComponents(lIntersectingComponents.Count - 2)}))
                                    Else
                                        dVectorsToIntersectionsMap.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), New List(Of IComponent)({lIntersectingComponents(lIntersectingComponents.Count - 1)}))
                                    End If
                                End If

                                If Not dIntersectionPointVectors.ContainsKey(lVectorsToIntersections(lVectorsToIntersections.Count - 1)) Then
                                    dIntersectionPointVectors.Add(lVectorsToIntersections(lVectorsToIntersections.Count - 1), lIntersectionPoints(lIntersectionPoints.Count - 1))
                                End If

                            End If

                        End If
                    Next

                    ' Ascending order makes the walk turn at the first meeting point along the
                    ' current component, before any farther one.
                    lVectorsToIntersections.Sort()

                    For Each dCounterClockwiseVector As Double In lVectorsToIntersections
                        Dim bFoundOneWithin180 As Boolean = False
                        Dim nMaxCDirection As Double = Double.MaxValue
                        Dim oCClosestComponent As IComponent = Nothing

                        ' From the candidates meeting at this distance, the one with the smallest
                        ' positive turning measure is chosen.
                        For Each oComponent As IComponent In dVectorsToIntersectionsMap(dCounterClockwiseVector)
                            Dim oVectorToComponentEndPoint2 As New VectorComponent
                            oVectorToComponentEndPoint2.GenerateFromStartPointEndPoint(oComponent.StartPoint, oComponent.EndPoint)

                            'now we are going to find the largest angle that is less that 180
                            Dim bIsValidComponent As Boolean = False

                            ' A candidate meeting exactly at the current component's end (distance
                            ' equal to its full length within 0.001) is accepted without the side
                            ' test.
                            If Math.Abs(dCounterClockwiseVector - oVectorToBottomLeftPoint.Magnitude) < 0.001 Then
                                bIsValidComponent = True
                            ElseIf oVectorToBottomLeftPoint.Direction < oVectorToComponentEndPoint.Direction Then
                                If oVectorToComponentEndPoint2.Direction > oVectorToBottomLeftPoint.Direction + 0.0001 And oVectorToComponentEndPoint2.Direction < oVectorToComponentEndPoint.Direction - 0.0001 Then
                                    bIsValidComponent = True
                                End If

                            Else
                                If oVectorToComponentEndPoint2.Direction > oVectorToBottomLeftPoint.Direction + 0.0001 Or oVectorToComponentEndPoint2.Direction < oVectorToComponentEndPoint.Direction - 0.0001 Then
                                    bIsValidComponent = True
                                End If

                            End If

                            If bIsValidComponent Then
                                ' Turning measure is the backward direction minus the candidate's,
                                ' wrapped into a positive range. For example, backward 3.0 and
                                ' candidate 2.0 give 1.0, while a candidate of 4.0 gives 3.0 -
                                ' (4.0 - 6.2832) = 5.2832, so the 2.0 candidate wins.
                                Dim nAngleDifference As Double = oVectorToComponentEndPoint.Direction - oVectorToComponentEndPoint2.Direction
                                ' A difference of 0.0001 or less means the candidate runs straight
                                ' back along the current component, and it is never chosen.
                                If Math.Abs(nAngleDifference) > 0.0001 Then
                                    If nAngleDifference < 0 Then
                                        nAngleDifference = oVectorToComponentEndPoint.Direction - (oVectorToComponentEndPoint2.Direction - (2 * Math.PI))

                                    End If

                                    If nAngleDifference < nMaxCDirection - 0.0001 Then
                                        nMaxCDirection = nAngleDifference
                                        oCClosestComponent = oComponent
                                        bFoundOneWithin180 = True
                                    End If
                                End If
                            End If
                        Next

                        ' The current component is emitted only up to the chosen meeting point.
                        ' Line copies just move their end point.
                        If bFoundOneWithin180 Then
                            Select Case oStartPointComponent.ComponentType
                                Case ComponentTypes.Line
                                    Dim oLine As New LineComponent(oStartPointComponent)
                                    oLine.EndPoint = dIntersectionPointVectors(dCounterClockwiseVector)
                                    oGSP.Components.Add(oLine)
                                Case ComponentTypes.Radius
                                    Dim oRadius As New RadiusComponent(oStartPointComponent)
                                    ' The arc is rebuilt through the meeting point with its radius
                                    ' kept. The point order passed depends on the sign of the
                                    ' original sweep.
                                    If oRadius.SweepAngle > 0 Then
                                        oRadius.CalculateFromStartPointEndPointRadius(oRadius.StartPoint, dIntersectionPointVectors(dCounterClockwiseVector), oRadius.Radius)
                                    Else
                                        oRadius.CalculateFromStartPointEndPointRadius(dIntersectionPointVectors(dCounterClockwiseVector), oRadius.StartPoint, oRadius.Radius)
                                    End If

                                    ' When the rebuilt arc's sweep sign differs from the
                                    ' original's, its start and end angles are swapped.
                                    If (CType(oStartPointComponent, RadiusComponent).SweepAngle > 0) <> (oRadius.SweepAngle > 0) Then
                                        Dim nSwapAngle As Double = oRadius.EndAngle
                                        oRadius.EndAngle = oRadius.StartAngle
                                        oRadius.StartAngle = nSwapAngle
                                    End If

                                    oGSP.Components.Add(oRadius)
                            End Select

                            ' The chosen candidate starts at the meeting point, so the next pass
                            ' continues the walk from there.
                            oStartPointComponent = oCClosestComponent

                            bDone = False
                            ' Stops at the nearest distance that produced a turn, so farther
                            ' meeting points on this component are not considered.
                            Exit For
                        End If

                    Next

                    ' When no turn was found, the boundary is closed by running the current
                    ' component to the start of the first boundary component.
                    If bDone Then
                        Select Case oStartPointComponent.ComponentType
                            Case ComponentTypes.Line
                                Dim oLine As New LineComponent(oStartPointComponent)
                                oLine.EndPoint = oInitialStartPointComponent.StartPoint
                                oGSP.Components.Add(oLine)
                            Case ComponentTypes.Radius
                                Dim oRadius As New RadiusComponent(oStartPointComponent)
                                oRadius.CalculateFromStartPointEndPointRadius(oRadius.StartPoint, oInitialStartPointComponent.StartPoint, oRadius.Radius)

                                oGSP.Components.Add(oRadius)
                        End Select
                        ' bDone is True here, so the loop condition ends the walk and the cap
                        ' check below is skipped.
                        Continue Do
                    End If

                    ' Caps the walk at 1000 emitted pieces. A walk that exceeds the cap yields an
                    ' empty shape instead of looping on.
                    If oGSP.Components.Count > 1000 Then
                        oGSP.Components.Clear()
                        bDone = True
                    End If
                Loop
            End If
        Else
            For Each oComponent In Me.Components
                Select Case oComponent.ComponentType
                    Case ComponentTypes.Line
                        oGSP.Components.Add(New LineComponent(oComponent))

                    Case ComponentTypes.Radius
                        oGSP.Components.Add(New RadiusComponent(oComponent))

                End Select
            Next
        End If

        ' The walk can emit overlapping, unordered or split pieces, so the result is cleaned,
        ' ordered and simplified before its properties are derived from the components.
        oGSP.RemoveOverlappingComponents()

        oGSP.SortComponentsClockwise()
        oGSP.SimplifyComponents()

        oGSP.RecalcuatePropertiesFromComponents()

        Return oGSP
    End Function

    ''' <summary>
    ''' Works on this object in place and does nothing when there are no components. Lines are split
    ''' first so that overlapping stretches become separate pieces RemoveDuplicateComponents can
    ''' compare. CombineComponents then rejoins the surviving pieces before sorting and
    ''' recalculating.
    ''' </summary>
    Public Sub GetPerimeterComponentsADP()
        If Components.Count > 0 Then
            SegmentComponents()
            RemoveDuplicateComponents()
            CombineComponents()
            SortComponentsClockwise()
            RecalcuatePropertiesFromComponents()

        End If
    End Sub

#Region "Segmenting Component Methods"

    ''' <summary>
    ''' Helper method to remove line componets that have been broken up or are blocking duplicates
    ''' </summary>
    Public Sub SegmentComponents()
        ' Replacements and removals are collected and applied after the scan, since changing
        ' Me.Components inside its own For Each would throw on the next iteration.
        Dim lNewComponents As New List(Of IComponent)
        Dim lRemoveComponents As New List(Of IComponent)
        ' Not used by the code that follows.
        Dim lDuplicateTestComponents As New List(Of IComponent)

        For Each oComponent In Me.Components
            Dim vSegmentCoords As New List(Of PointD)

            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    Dim oMainLine As LineComponent = CType(oComponent, LineComponent)

                    If oMainLine IsNot Nothing Then
                        ' Holds the line's own points plus every point of another line that splits
                        ' it, sorted.
                        vSegmentCoords = Me.GetSegmentingCoordinates(oMainLine, Me.Components)

                        ' More than two points means at least one split point lies on the line, so
                        ' it is replaced. Arcs are never split here.
                        If vSegmentCoords.Count > 2 Then
                            For iIndex As Integer = 1 To vSegmentCoords.Count - 1
                                Dim vPrimaryPoint As PointD = vSegmentCoords(iIndex)
                                Dim vNextPrimaryPoint As PointD = vSegmentCoords(iIndex - 1)

                                If Not SharedLibrary.MathHelpers.PointsAreEqual(vPrimaryPoint, vNextPrimaryPoint) Then

                                    ' Each new line joins a point to the one before it in sorted
                                    ' order. Equal neighbours are skipped so no zero-length line
                                    ' is made.
                                    Dim oNewLine As New LineComponent(vPrimaryPoint, vNextPrimaryPoint, False)
                                    'no need to remove this line. since we are generating a new line comopnent the old one will not be added

                                    If oNewLine IsNot Nothing Then
                                        lNewComponents.Add(oNewLine)
                                    End If
                                End If
                            Next

                            lRemoveComponents.Add(oMainLine)
                        End If
                    End If
            End Select
        Next

        'remove old line components
        For Each oLineComponent As LineComponent In lRemoveComponents
            Me.Components.Remove(oLineComponent)
        Next

        'add new line components
        For Each oLineComponent As LineComponent In lNewComponents
            Me.Components.Add(oLineComponent)
        Next
    End Sub

    ''' <summary>
    ''' Collects the main line's own points, then adds each point of any line in lCompareComponents
    ''' that DoesPointSegmentLine accepts for the main line. The sort uses PointD's own ordering,
    ''' and consecutive pairs in that order become the new segments.
    ''' </summary>
    Public Function GetSegmentingCoordinates(ByVal oMainLine As LineComponent, ByVal lCompareComponents As List(Of IComponent)) As List(Of PointD)
        Dim lRetPoints As New List(Of PointD)

        If oMainLine IsNot Nothing Then
            lRetPoints.AddRange(oMainLine.GetAllPoints)

            ' The list passed in can include the main line itself. Its points are already present,
            ' so the duplicate check filters them out.
            For Each oCompareComponent In lCompareComponents
                Dim oNextLine As LineComponent = Nothing

                If oCompareComponent.ComponentType = ComponentTypes.Line Then
                    oNextLine = CType(oCompareComponent, LineComponent)
                End If

                If oNextLine IsNot Nothing Then
                    For Each vPoint As PointD In oNextLine.GetAllPoints
                        ' Duplicates are tested with tolerant point comparison, so near-equal
                        ' points from different lines are kept only once.
                        If oMainLine.DoesPointSegmentLine(vPoint) AndAlso Not ListContainsPoint(lRetPoints, vPoint) Then
                            lRetPoints.Add(vPoint)
                        End If
                    Next
                End If
            Next
        End If

        lRetPoints.Sort()

        Return lRetPoints
    End Function

    ''' <summary>
    ''' A linear scan using PointsAreEqual instead of List.Contains, so points within the helper's
    ''' tolerance count as present.
    ''' </summary>
    Public Function ListContainsPoint(ByVal lPoints As List(Of PointD), ByVal oMainPoint As PointD) As Boolean
        Dim bRet As Boolean = False

        For Each vPoint As PointD In lPoints
            If SharedLibrary.MathHelpers.PointsAreEqual(oMainPoint, vPoint) Then
                bRet = True
                Exit For
            End If
        Next

        Return bRet
    End Function

    ''' <summary>
    ''' Lines are merged before arcs. Each pass only ever merges components of its own type.
    ''' </summary>
    Public Sub CombineComponents()
        CombineLineComponents()
        CombineRadiusComponents()
    End Sub

    Private Sub CombineLineComponents()
        Dim lBaseLines As New System.Collections.Generic.List(Of LineComponent)
        Dim bContinueLoop As Boolean
        Dim nBaseDirection As Double
        Dim oBaseLine As LineComponent
        Dim bAreSame As Boolean
        Dim bAreOpposite As Boolean
        Dim nComponentDirection As Double
        Dim nAngleDifference As Double

        For Each oComponent As IComponent In Me.Components
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    ' Works on a separate list so that lines already merged away can be dropped
                    ' without disturbing the iteration over Me.Components.
                    lBaseLines.Add(TryCast(oComponent, LineComponent))
            End Select
        Next

        ' Each pass takes the last remaining line as the base and absorbs every line that
        ' continues it. The final leftover line is never a base, but it has already been offered
        ' to each earlier base.
        Do Until lBaseLines.Count <= 1
            oBaseLine = lBaseLines(lBaseLines.Count - 1)
            lBaseLines.RemoveAt(lBaseLines.Count - 1)

            nBaseDirection = oBaseLine.GetVector.Direction

            ' A Direction within 0.0001 of 2π is treated as 0, so a line at 2π compares as
            ' parallel to one at 0.
            If Math.Abs(nBaseDirection - (2 * Math.PI)) < 0.0001 Then
                nBaseDirection = 0
            End If

            bContinueLoop = True

            ' Repeats full passes until one merges nothing, because extending the base can make a
            ' line joinable that an earlier pass in the same round skipped.
            Do Until bContinueLoop = False
                bContinueLoop = False

                ' Runs backwards so that RemoveAt on the current index does not shift the lines
                ' still to be visited.
                For iCounter As Integer = lBaseLines.Count - 1 To 0 Step -1
                    Dim oCompariosnLine As LineComponent = lBaseLines(iCounter)

                    nComponentDirection = oCompariosnLine.GetVector.Direction

                    If Math.Abs(nComponentDirection - (2 * Math.PI)) < 0.0001 Then
                        nComponentDirection = 0
                    End If

                    nAngleDifference = Math.Abs(nBaseDirection - nComponentDirection)

                    bAreSame = False
                    bAreOpposite = False

                    ' Parallel lines that also share an end point are collinear, so direction plus
                    ' an end-point match is enough to merge. Opposite means the directions differ
                    ' by π within 0.0001.
                    If nAngleDifference < 0.0001 Then
                        bAreSame = True
                    ElseIf Math.Abs(nAngleDifference - Math.PI) < 0.0001 Then
                        bAreOpposite = True
                    End If

                    ' The base is extended in place, and the absorbed line leaves both
                    ' Me.Components and the working list.
                    If TryCombineOnEndPoints(oBaseLine, oCompariosnLine, bAreSame, bAreOpposite) Then
                        Me.Components.Remove(oCompariosnLine)
                        lBaseLines.RemoveAt(iCounter)
                        bContinueLoop = True
                    End If
                Next
            Loop
        Loop
    End Sub

    Private Sub CombineRadiusComponents()
        Dim lBaseRadiuses As New System.Collections.Generic.List(Of RadiusComponent)
        Dim bContinueLoop As Boolean
        Dim oBaseRadius As RadiusComponent
        Dim oCompareRadius As RadiusComponent
        Dim bAreSame As Boolean
        Dim bAreOpposite As Boolean

        For Each oComponent As IComponent In Me.Components
            Select Case oComponent.ComponentType
                Case ComponentTypes.Radius
                    lBaseRadiuses.Add(TryCast(oComponent, RadiusComponent))
            End Select
        Next

        Do Until lBaseRadiuses.Count <= 1
            oBaseRadius = lBaseRadiuses(lBaseRadiuses.Count - 1)
            lBaseRadiuses.RemoveAt(lBaseRadiuses.Count - 1)

            bContinueLoop = True

            Do Until bContinueLoop = False
                bContinueLoop = False

                For iCounter As Integer = lBaseRadiuses.Count - 1 To 0 Step -1
                    oCompareRadius = lBaseRadiuses(iCounter)
                    bAreSame = False
                    bAreOpposite = False

                    ' Arcs are merged only when they share a centre and their radii agree within
                    ' 0.001. The sign of the sweep decides same or opposite direction.
                    If SharedLibrary.MathHelpers.PointsAreEqual(oBaseRadius.CenterPoint, oCompareRadius.CenterPoint) AndAlso Math.Abs(oBaseRadius.Radius - oCompareRadius.Radius) < 0.001 Then
                        If (oBaseRadius.SweepAngle > 0) = (oCompareRadius.SweepAngle > 0) Then
                            bAreSame = True
                        Else
                            bAreOpposite = True
                        End If

                        If TryCombineOnEndPoints(oBaseRadius, oCompareRadius, bAreSame, bAreOpposite) Then
                            Me.Components.Remove(oCompareRadius)
                            lBaseRadiuses.RemoveAt(iCounter)
                            bContinueLoop = True
                        End If
                    End If
                Next
            Loop
        Loop
    End Sub

    ''' <summary>
    ''' Extends primaryComponent in place when secondaryComponent continues it. For example, in the
    ''' same direction, base (0,0)-(5,0) and other (5,0)-(9,0) give base (0,0)-(9,0). In opposite
    ''' directions, base (0,0)-(5,0) and other (9,0)-(5,0) share an end, and the base end becomes
    ''' (9,0). Returns False, changing nothing, when neither end joins.
    ''' </summary>
    Private Shared Function TryCombineOnEndPoints(ByVal primaryComponent As IComponent, ByVal secondaryComponent As IComponent, ByVal sameDirection As Boolean, ByVal oppositeDirection As Boolean) As Boolean
        If sameDirection Then
            If SharedLibrary.MathHelpers.PointsAreEqual(primaryComponent.EndPoint, secondaryComponent.StartPoint) Then
                primaryComponent.UpdateEndPoint(secondaryComponent.EndPoint)
                Return True
            ElseIf SharedLibrary.MathHelpers.PointsAreEqual(secondaryComponent.EndPoint, primaryComponent.StartPoint) Then
                primaryComponent.UpdateStartPoint(secondaryComponent.StartPoint)
                Return True
            End If
        ElseIf oppositeDirection Then
            ' The other component runs the opposite way, so its start point is the far end to
            ' extend to when the end points meet.
            If SharedLibrary.MathHelpers.PointsAreEqual(primaryComponent.EndPoint, secondaryComponent.EndPoint) Then
                primaryComponent.UpdateEndPoint(secondaryComponent.StartPoint)
                Return True
            ElseIf SharedLibrary.MathHelpers.PointsAreEqual(secondaryComponent.StartPoint, primaryComponent.StartPoint) Then
                primaryComponent.UpdateStartPoint(secondaryComponent.EndPoint)
                Return True
            End If
        End If

        ' Also reached when neither flag is set, so unrelated components are never joined.
        Return False
    End Function

    ''' <summary>
    ''' Helper method to remove components that overlap, removes every component of a group of matching components
    ''' </summary>
    Public Sub RemoveDuplicateComponents()
        ' Collects every component to drop. A component is added together with everything its
        ' ComponentsMatch accepts, so no member of a matched group survives.
        Dim lGrabOne As New List(Of IComponent)
        Dim lTestList As New List(Of IComponent)

        'first find the duplicate lines that might overlap

        For Each oComponent As IComponent In Me.Components
            ' A component already collected as part of an earlier group is not tested again.
            If Not lGrabOne.Contains(oComponent) Then
                lTestList = Me.Components.FindAll(AddressOf oComponent.ComponentsMatch)

                If lTestList.Count > 0 Then
                    lGrabOne.Add(oComponent)

                    For Each oTestComponent As IComponent In lTestList
                        lGrabOne.Add(oTestComponent)
                    Next
                End If
            End If
        Next

        ' Removal is deferred until the scan over Me.Components is finished. A component collected
        ' twice is simply not found on its second Remove.
        For Each oComponent As IComponent In lGrabOne
            Me.Components.Remove(oComponent)
        Next
    End Sub
#End Region


    ''' <summary>
    ''' Returns the points of the primary component that coincide, within tolerance, with any point
    ''' of the secondary. A missing component or the same instance passed twice yields an empty
    ''' list. One primary point can appear more than once if it matches several secondary points.
    ''' </summary>
    Public Shared Function GetComponentIntersections(ByVal oPrimaryComponent As IComponent, ByVal oSecondaryComponent As IComponent) As List(Of PointD)
        Dim lRetPoints As New List(Of PointD)

        If oPrimaryComponent IsNot Nothing AndAlso oSecondaryComponent IsNot Nothing AndAlso oPrimaryComponent IsNot oSecondaryComponent Then
            Dim lPrimaryPoints As List(Of PointD) = oPrimaryComponent.GetAllPoints()
            Dim lSecondaryPoints As List(Of PointD) = oSecondaryComponent.GetAllPoints()

            If lPrimaryPoints.Count > 0 AndAlso lSecondaryPoints.Count > 0 Then
                For Each vPrimaryPoint As PointD In lPrimaryPoints
                    For Each vSecondaryPoint As PointD In lSecondaryPoints
                        If SharedLibrary.MathHelpers.PointsAreEqual(vPrimaryPoint, vSecondaryPoint) Then
                            lRetPoints.Add(vPrimaryPoint)
                        End If
                    Next
                Next
            End If
        End If

        Return lRetPoints
    End Function

    ''' <summary>
    ''' Starts from the first key of SourcePoints and gathers components along each of its linked
    ''' parings, always clockwise.
    ''' </summary>
    Private Function GetComponentsFromParings(ByVal SourcePoints As Dictionary(Of ExtendedPointDetails, Integer)) As IComponent()
        Dim lRetComponents As New List(Of IComponent)
        ' One dictionary is created here and passed to every call below, so those calls share it.
        Dim oNewSourceCompnentPaths As New Dictionary(Of ExtendedPointDetails, Integer)


        ' Read before the count check, but used only when the dictionary has at least one key.
        Dim oPoint As ExtendedPointDetails = SourcePoints.Keys.FirstOrDefault

        If SourcePoints.Count > 0 Then
            For Each oParing As PolygonComponentParing In oPoint.LinkedComponents
                lRetComponents.AddRange(GetComponentsFromParings(SourcePoints, oNewSourceCompnentPaths, oPoint, oParing, DrawingDirections.Clockwise))
            Next
        End If

        Return lRetComponents.ToArray
    End Function
#End Region
#End Region

End Class
