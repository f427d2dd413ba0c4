' Trims a set of lines and arcs down to the pieces that lie on the counted side of every other
' piece, and tags pieces with a location. GetHalfPlanIntersectionComponents extends each line,
' collects every crossing point, and keeps the points and input pieces that pass
' GetPointOverlapParings' side test against all pieces. It then pairs each kept point with the
' pieces on it and passes those pairings to NewGetParedComponents, which cuts new pieces between
' points that share a piece. SimplifyComponentList drops lines and arcs covered by others, and
' GetYValueFromCircle evaluates the upper half of a circle. AssignGenericComponentLocations writes
' a ComponentLocations value onto the pieces passed in, from a line's direction or an arc's
' orientation and sweep.
Imports WeltaRia.CommonLibrary

Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary
    Partial Public Class DrawingHelpers
        Inherits VSACommon


        ''' <summary>
        ''' Returns the pieces bounding the area that passes the side test of every input piece.
        ''' Input lines are replaced by new LineComponent objects stretched 10000 units each way, so
        ''' that crossings beyond their ends are found. Only Line and Radius pieces are handled; any
        ''' other type has no entry in ComponentTestPointDictionary, and the lookup further down
        ''' throws KeyNotFoundException.
        ''' </summary>
        Public Shared Function GetHalfPlanIntersectionComponents( _
                ByVal TestComponents() As IComponent) As IComponent()

            Dim PreReturnComponents As New List(Of IComponent)
            Dim DerivedComponents As New List(Of IComponent)
            Dim IntersectionPoints As New List(Of PointD)
            ' Holds each accepted crossing point together with the distinct kept input pieces that
            ' pass through it; this is the input to NewGetParedComponents.
            Dim DerivedComponentParings As New List(Of PointComponentsParing)

            ' Sample points per input piece, used to decide whether the piece itself lies on the
            ' counted side of every derived piece.
            Dim ComponentTestPointDictionary As New Dictionary(Of IComponent, PointD())

            For Each aComponent As IComponent In TestComponents
                Select Case aComponent.ComponentType
                    Case ComponentTypes.Line
                        'only worry about the 1/2 wpt
                        Dim TestPoints As New List(Of PointD)
                        Dim TestPointVector As New VectorComponent
                        TestPointVector.GenerateFromStartPointEndPoint(aComponent.StartPoint, aComponent.EndPoint)
                        ' The loop runs only once, with i = 1, so a line gets a single sample at
                        ' half its length; a line of length 8 is sampled 4 units from its start.
                        For i As Integer = 1 To 1
                            TestPointVector.Magnitude = DirectCast(aComponent, LineComponent).Length / 2 * i
                            TestPoints.Add(TestPointVector.GetDestinationPoint(aComponent.StartPoint))
                        Next
                        ComponentTestPointDictionary.Add(aComponent, TestPoints.ToArray)
                    Case ComponentTypes.Radius
                        Dim TestPoints As New List(Of PointD)
                        ' The arc is split with ConvertToPolyLine(2), and the end point of every
                        ' segment except the last is taken, so the arc's own end points are never
                        ' sampled.
                        Dim RadiusLineSegments() As LineComponent = DirectCast(aComponent, RadiusComponent).ConvertToPolyLine(2)
                        For i As Integer = 0 To UBound(RadiusLineSegments) - 1
                            TestPoints.Add(RadiusLineSegments(i).EndPoint)
                        Next
                        ComponentTestPointDictionary.Add(aComponent, TestPoints.ToArray)
                End Select

                Select Case aComponent.ComponentType
                    Case ComponentTypes.Line
                        'add the original component to the collection
                        Dim ExtendedLine As New LineComponent(DirectCast(aComponent, LineComponent))
                        'extend the line so it intersects every component
                        Dim ExtenderVectorComponent As New VectorComponent
                        ' The vector first takes the line's direction, then is rebuilt at
                        ' magnitude 10000, so each end moves outward by 10000 units. For example,
                        ' (0,0)-(3,4) becomes roughly (-6000,-8000)-(6003,8004), of length 20005.
                        ExtenderVectorComponent.GenerateFromStartPointEndPoint(ExtendedLine.StartPoint, ExtendedLine.EndPoint)
                        ExtenderVectorComponent.GenerateFromMagnitudeAndDirection(10000, ExtenderVectorComponent.Direction)
                        ExtendedLine.EndPoint = ExtenderVectorComponent.GetDestinationPoint(ExtendedLine.EndPoint)
                        ' Adding pi reverses the direction, so the start moves backward along the
                        ' line rather than forward.
                        ExtenderVectorComponent.GenerateFromMagnitudeAndDirection(10000, ExtenderVectorComponent.Direction + Math.PI)
                        ExtendedLine.StartPoint = ExtenderVectorComponent.GetDestinationPoint(ExtendedLine.StartPoint)
                        ' Only the stretched line goes into DerivedComponents. The crossings and
                        ' the side tests below all use this long line, not the input piece.
                        DerivedComponents.Add(ExtendedLine)

                    ' Arcs are not stretched, so the crossings involving an arc are only those
                    ' that GetIntersectionPoints finds on the arc as it is.
                    Case ComponentTypes.Radius
                        'add the original component to the collection
                        DerivedComponents.Add(New RadiusComponent(DirectCast(aComponent, RadiusComponent)))

                End Select
            Next

            ' Every ordered pair with i <> j is visited, so each pair is intersected twice. The
            ' repeated points are absorbed by the 0.001 check below, which keeps the first point
            ' found and drops any later one within 0.001 of it in both X and Y.
            For i As Integer = 0 To DerivedComponents.Count - 1
                For j As Integer = 0 To DerivedComponents.Count - 1
                    If i <> j Then
                        For Each anIntersectionPoint As PointD In DerivedComponents(i).GetIntersectionPoints(DerivedComponents(j))
                            Dim PointAdded As Boolean = False
                            For Each aTestPoint As PointD In IntersectionPoints
                                If Math.Abs(aTestPoint.X - anIntersectionPoint.X) < 0.001 And Math.Abs(aTestPoint.Y - anIntersectionPoint.Y) < 0.001 Then
                                    PointAdded = True
                                    Exit For
                                End If
                            Next
                            If Not PointAdded Then
                                'add the point to the collection
                                IntersectionPoints.Add(anIntersectionPoint)
                            End If
                        Next
                    End If
                Next
            Next
            ' A point or sample passes only if every derived piece counts it. With 4 derived
            ' pieces, a pairing count of 3 means one piece has the point on its other side.
            Dim MaxThreshold As Integer = DerivedComponents.Count

            Dim ProjectedComponents As New List(Of IComponent)
            For Each originalComponent As IComponent In TestComponents
                Dim Accepted As Boolean = True
                ' Each sample of the input piece is counted against all derived pieces. One sample
                ' that falls short of MaxThreshold rejects the whole piece.
                For Each aPointParing As KeyValuePair(Of PointD, Integer) In GetPointOverlapParings(ComponentTestPointDictionary(originalComponent), DerivedComponents.ToArray)
                    If aPointParing.Value <> MaxThreshold Then
                        Accepted = False
                        Exit For
                    End If
                Next
                If Accepted Then
                    ProjectedComponents.Add(originalComponent)
                End If
            Next

            'now find the intersection points that overlap the exploded version with the original and keep those in
            For Each aPointParing As KeyValuePair(Of PointD, Integer) In GetPointOverlapParings(IntersectionPoints.ToArray, DerivedComponents.ToArray)
                ' Only crossing points on the counted side of every derived piece are kept. These
                ' are the corners of the region that survives.
                If aPointParing.Value = MaxThreshold Then
                    Dim PointComponents As New List(Of IComponent)
                    ' Membership is tested with IsPointOnLine against the kept input piece, not
                    ' its stretched copy. A crossing that lies on a line's stretched part beyond
                    ' its real ends is therefore not attached to that line.
                    For Each parelComponent As IComponent In ProjectedComponents
                        If parelComponent.IsPointOnLine(aPointParing.Key) Then
                            Dim ComponentAdded As Boolean = False
                            ' The search stops at the first listed piece whose end points match
                            ' within 0.001. If that piece is of another type, or is an arc with a
                            ' different center or radius, ComponentAdded stays False and the new
                            ' piece is still added. Pieces of the same type with matching ends,
                            ' and arcs that also match in center and radius, are not added again.
                            For Each pconent As IComponent In PointComponents
                                'check for component equivalency
                                If Math.Abs(pconent.StartPoint.X - parelComponent.StartPoint.X) < 0.001 And _
                                Math.Abs(pconent.StartPoint.Y - parelComponent.StartPoint.Y) < 0.001 And _
                                Math.Abs(pconent.EndPoint.X - parelComponent.EndPoint.X) < 0.001 And _
                                Math.Abs(pconent.EndPoint.Y - parelComponent.EndPoint.Y) < 0.001 Then
                                    'potentially equal : do some deeper checks
                                    If parelComponent.ComponentType <> pconent.ComponentType Then Exit For
                                    Select Case parelComponent.ComponentType
                                        Case ComponentTypes.Radius
                                            If Math.Abs(DirectCast(parelComponent, RadiusComponent).CenterPoint.X - DirectCast(pconent, RadiusComponent).CenterPoint.X) < 0.001 And _
                                            Math.Abs(DirectCast(parelComponent, RadiusComponent).CenterPoint.Y - DirectCast(pconent, RadiusComponent).CenterPoint.Y) < 0.001 Then
                                                If Math.Abs(DirectCast(parelComponent, RadiusComponent).Radius - DirectCast(pconent, RadiusComponent).Radius) < 0.001 Then
                                                    'they are equal
                                                    ComponentAdded = True
                                                End If
                                            End If
                                        Case Else
                                            'equal
                                            ComponentAdded = True
                                    End Select
                                    Exit For
                                End If
                            Next
                            If Not ComponentAdded Then
                                PointComponents.Add(parelComponent)
                            End If
                        End If
                    Next
                    ' A pairing is recorded even when no kept piece passes through the point, in
                    ' which case its list is empty.
                    DerivedComponentParings.Add(New PointComponentsParing(aPointParing.Key, PointComponents))
                End If
            Next

            ' The result consists only of the new pieces that NewGetParedComponents cuts between
            ' the kept points, not the kept input pieces themselves.
            PreReturnComponents.AddRange(NewGetParedComponents(DerivedComponentParings.ToArray, DerivedComponents.ToArray))

            Return PreReturnComponents.ToArray
        End Function

        ''' <summary>
        ''' Drops any line whose two endpoints both lie on another line, and any arc lying inside
        ''' another arc with the same center and radius; of equal copies the first is kept. The
        ''' rest come back as new objects. Pieces of other types are left out.
        ''' </summary>
        Public Shared Function SimplifyComponentList(ByVal SourceComponents() As IComponent) As IComponent()
            Dim ReturnComponents As New List(Of IComponent)
            For Each evaluationComponent As IComponent In SourceComponents
                'determine if any other line contains this line or radius contains this radius
                Dim AddComponent As Boolean = True
                ' PassedSelf settles ties between pieces that contain each other. A containing
                ' piece listed before the evaluated one always drops it. A piece listed after it
                ' drops it only if the evaluated piece does not also contain that piece.
                Dim PassedSelf As Boolean = False
                For Each testComponent As IComponent In SourceComponents
                    ' Self is detected by reference, so if the same object appears twice, both
                    ' entries skip each other and both are returned.
                    If evaluationComponent Is testComponent Then
                        PassedSelf = True
                        Continue For
                    End If
                    ' A line is compared only with lines and an arc only with arcs; mixed pairs
                    ' never drop anything.
                    If evaluationComponent.ComponentType = ComponentTypes.Line And testComponent.ComponentType = ComponentTypes.Line Then
                        'if both points of the evaluation component exist on the test component
                        If testComponent.IsPointOnLine(evaluationComponent.StartPoint) = True And _
                        testComponent.IsPointOnLine(evaluationComponent.EndPoint) = True Then
                            'don't add this component into the collection
                            If Not PassedSelf Or Not (evaluationComponent.IsPointOnLine(testComponent.StartPoint) = True And _
                            evaluationComponent.IsPointOnLine(testComponent.EndPoint) = True) Then
                                ' For example, with A = (0,0)-(4,0) listed before B = (1,0)-(3,0),
                                ' B is dropped because both its ends lie on A, while A is kept
                                ' because B contains only part of A. If two equal lines exist, the
                                ' first is kept and the second is dropped.
                                AddComponent = False
                            End If
                        End If

                    ElseIf evaluationComponent.ComponentType = ComponentTypes.Radius And testComponent.ComponentType = ComponentTypes.Radius Then
                        'check to see if this component is completely contained in the testcomponent (exact parameters, startangle, endangle, center, radius)
                        If Math.Abs(DirectCast(evaluationComponent, RadiusComponent).CenterPoint.X - DirectCast(testComponent, RadiusComponent).CenterPoint.X) < 0.001 And _
                        Math.Abs(DirectCast(evaluationComponent, RadiusComponent).CenterPoint.Y - DirectCast(testComponent, RadiusComponent).CenterPoint.Y) < 0.001 Then
                            If Math.Abs(DirectCast(evaluationComponent, RadiusComponent).Radius - DirectCast(testComponent, RadiusComponent).Radius) < 0.001 Then
                                ' Containment compares StartAngle and EndAngle directly with a
                                ' 0.001 margin. An arc counts as inside another only when its
                                ' angle range falls inside the other's as plain numbers.
                                If DirectCast(evaluationComponent, RadiusComponent).StartAngle >= DirectCast(testComponent, RadiusComponent).StartAngle - 0.001 And _
                                DirectCast(evaluationComponent, RadiusComponent).EndAngle <= DirectCast(testComponent, RadiusComponent).EndAngle + 0.001 Then
                                    'these components are coicidal, on is contained within the other, don't add the smaller one to the collection
                                    If Not PassedSelf Or Not (DirectCast(testComponent, RadiusComponent).StartAngle >= DirectCast(evaluationComponent, RadiusComponent).StartAngle - 0.001 And _
                                    DirectCast(testComponent, RadiusComponent).EndAngle <= DirectCast(evaluationComponent, RadiusComponent).EndAngle + 0.001) Then
                                        AddComponent = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                If AddComponent Then
                    Select Case evaluationComponent.ComponentType
                        Case ComponentTypes.Line
                            ReturnComponents.Add(New LineComponent(DirectCast(evaluationComponent, LineComponent)))
                        Case ComponentTypes.Radius
                            ReturnComponents.Add(New RadiusComponent(DirectCast(evaluationComponent, RadiusComponent)))
                    End Select
                End If
            Next
            Return ReturnComponents.ToArray
        End Function

        ''' <summary>
        ''' Returns the upper-half y of the circle at the given x: center.Y + sqrt(r^2 - (x -
        ''' center.X)^2). With center (0,0), r = 5 and x = 3, this gives 4.
        ''' </summary>
        Public Shared Function GetYValueFromCircle(ByVal StartXCalc As Double, ByVal CenterPoint As PointD, ByVal Radius As Double) As Double
            Dim ReturnYValue As Double

            ReturnYValue = (Math.Sqrt(Math.Pow(Radius, 2) - Math.Pow(StartXCalc - CenterPoint.X, 2))) + CenterPoint.Y
            ' An x just outside the circle makes the square root NaN. If x is within 0.001 of the
            ' circle's left or right edge, center.Y is returned instead; for example, r = 5 and x
            ' = 5.0005 gives 0. Farther out, such as x = 6, NaN is returned.
            If Double.IsNaN(ReturnYValue) Then
                If Math.Abs(Radius - Math.Abs(StartXCalc - CenterPoint.X)) < 0.001 Then
                    ReturnYValue = CenterPoint.Y
                End If
            End If

            Return ReturnYValue
        End Function

        ''' <summary>
        ''' Returns one pair per input point, in input order and with duplicates kept. Each pair
        ''' holds the point and how many pieces have that point on their counted side or on their
        ''' line. Pieces other than Line and Radius never count. GetHalfPlanIntersectionComponents
        ''' compares these counts with the total number of pieces.
        ''' </summary>
        Public Shared Function GetPointOverlapParings(ByVal SourcePoints() As PointD, ByVal SourceComponents() As IComponent) As KeyValuePair(Of PointD, Integer)()
            Dim ReturnParings As New List(Of KeyValuePair(Of PointD, Integer))
            Dim PossitiveParings As Integer
            For Each aTestPoint As PointD In SourcePoints
                PossitiveParings = 0
                For Each aComponent As IComponent In SourceComponents
                    Select Case aComponent.ComponentType
                        Case ComponentTypes.Line
                            Dim oComponentVector As New VectorComponent
                            Dim oPointVector As New VectorComponent
                            oComponentVector.GenerateFromStartPointEndPoint(aComponent.StartPoint, aComponent.EndPoint)
                            oPointVector.GenerateFromStartPointEndPoint(aComponent.StartPoint, aTestPoint)
                            ' The point counts when the angle from the start to the point, taken
                            ' relative to the line's own angle within 0 to 2 pi, is at most 0 or
                            ' at least pi, each within 1e-6. A point on the line ahead of or
                            ' behind its start has one of those angles and counts.
                            Dim RelativeDirection As Double = oPointVector.Direction - oComponentVector.Direction
                            ' Wrapping a negative difference by 2 pi puts the relative angle in
                            ' the range 0 to 2 pi. For example, a line angle of 2.0 and a point
                            ' angle of 1.0 give -1.0, which becomes 5.28 and counts; a point angle
                            ' of 2.5 gives 0.5 and does not count.
                            If RelativeDirection < 0 Then RelativeDirection += 2 * Math.PI
                            If RelativeDirection <= 0.000001 Or RelativeDirection >= Math.PI - 0.000001 Then
                                PossitiveParings += 1
                            End If
                        Case ComponentTypes.Radius
                            'overlap to the 1/2 direction of the line
                            Dim LineVectorComponent As New VectorComponent
                            Dim PointVectorComponent As New VectorComponent
                            ' An arc is tested against the straight chord from its start point to
                            ' its end point, stretched 10000 units each way like the lines in
                            ' GetHalfPlanIntersectionComponents.
                            Dim testBisector As New LineComponent(aComponent.StartPoint, aComponent.EndPoint, False)
                            Dim LineExtender As New VectorComponent
                            LineExtender.GenerateFromStartPointEndPoint(testBisector.StartPoint, testBisector.EndPoint)
                            LineExtender.GenerateFromMagnitudeAndDirection(10000, LineExtender.Direction)
                            testBisector.EndPoint = LineExtender.GetDestinationPoint(testBisector.EndPoint)
                            LineExtender.GenerateFromMagnitudeAndDirection(10000, LineExtender.Direction + Math.PI)
                            testBisector.StartPoint = LineExtender.GetDestinationPoint(testBisector.StartPoint)
                            ' The chord is measured from its far end back toward its start when
                            ' StartAngle is below pi, and from start to end otherwise. This
                            ' mirrors which side of the chord counts, depending on where the arc
                            ' begins.
                            If DirectCast(aComponent, RadiusComponent).StartAngle < Math.PI Then
                                LineVectorComponent.GenerateFromStartPointEndPoint(testBisector.EndPoint, testBisector.StartPoint)
                                PointVectorComponent.GenerateFromStartPointEndPoint(testBisector.EndPoint, aTestPoint)
                            Else
                                LineVectorComponent.GenerateFromStartPointEndPoint(testBisector.StartPoint, testBisector.EndPoint)
                                PointVectorComponent.GenerateFromStartPointEndPoint(testBisector.StartPoint, aTestPoint)
                            End If
                            Dim RelativeArcDirection As Double = PointVectorComponent.Direction - LineVectorComponent.Direction
                            If RelativeArcDirection < 0 Then RelativeArcDirection += 2 * Math.PI
                            If RelativeArcDirection <= 0.000001 Or RelativeArcDirection >= Math.PI - 0.000001 Then
                                PossitiveParings += 1
                            End If
                    End Select
                Next
                ReturnParings.Add(New KeyValuePair(Of PointD, Integer)(aTestPoint, PossitiveParings))
            Next
            Return ReturnParings.ToArray
        End Function


        ''' <summary>
        ''' Builds new pieces between kept points, using PointComponentParings to tell which input
        ''' pieces pass through each point. Each point gets a working pairing with an empty list.
        ''' Passes repeat until every working list holds at least two pieces, or until the pass cap
        ''' is reached. The result is the list of distinct new pieces gathered across all passes. An
        ''' empty input returns an empty array after one pass.
        ''' </summary>
        Private Shared Function NewGetParedComponents(ByVal PointComponentParings() As PointComponentsParing, ByVal RawComponents() As IComponent) As IComponent()
            Dim ReturnComponents As New List(Of IComponent)
            Dim DerivedComponents As New List(Of PointComponentsParing)
            Dim Complete As Boolean = False
            Dim iterator As Integer = 0
            For Each testPCPN As PointComponentsParing In PointComponentParings
                Dim newParing As New PointComponentsParing(testPCPN.SourcePoint, New List(Of IComponent))
                'add this paring to the collection
                DerivedComponents.Add(newParing)
            Next
            While Complete = False
                'loop all the components, try to produce paring points
                For Each aComponent As PointComponentsParing In DerivedComponents
                    'if this collection of points has < 2 components
                    If aComponent.Components.Count < 2 Then
                        'get the source parings for this point
                        Dim sourceParing As PointComponentsParing = Nothing
                        ' Points are matched with the = operator of PointD, not with the 0.001
                        ' tolerance used elsewhere. The match is always found, because each
                        ' working pairing was made from an original with the same point.
                        For Each original As PointComponentsParing In PointComponentParings
                            If original.SourcePoint = aComponent.SourcePoint Then
                                'this is the one (as far as points are concerned)
                                sourceParing = original
                                Exit For
                            End If
                        Next
                        If Not IsNothing(sourceParing) Then
                            'test source components to paring compoennts
                            For Each aSourceComponent As IComponent In sourceParing.Components
                                For Each aPointComponentCandidate As PointComponentsParing In DerivedComponents
                                    ' Positions are compared with IndexOf so that a point is never
                                    ' paired with itself.
                                    If DerivedComponents.IndexOf(aComponent) <> DerivedComponents.IndexOf(aPointComponentCandidate) Then
                                        'don't test the same point
                                        Dim Processed As Boolean = False
                                        Dim candidatePointsParing As PointComponentsParing = Nothing
                                        'find the same paring in the original data
                                        For Each original As PointComponentsParing In PointComponentParings
                                            If original.SourcePoint = aPointComponentCandidate.SourcePoint Then
                                                'this is the one
                                                candidatePointsParing = original
                                                Exit For
                                            End If
                                        Next
                                        'if any this components are record for the connection
                                        For Each anOriginalCandidateComponent As IComponent In candidatePointsParing.Components
                                            ' Reference equality: the candidate point must carry
                                            ' the very same input piece, not just an equal one.
                                            If aSourceComponent Is anOriginalCandidateComponent Then
                                                'see if a compoennt with these start/endpoints exist in the collection
                                                Dim newComponent As IComponent = Nothing
                                                Select Case aSourceComponent.ComponentType
                                                    Case ComponentTypes.Line
                                                        ' A line piece runs from this point to the candidate
                                                        ' point; for example, points (0,0) and (4,0) on the
                                                        ' same line give (0,0)-(4,0).
                                                        newComponent = New LineComponent(DirectCast(aSourceComponent, LineComponent))
                                                        newComponent.StartPoint = aComponent.SourcePoint
                                                        newComponent.EndPoint = aPointComponentCandidate.SourcePoint
                                                    Case ComponentTypes.Radius
                                                        newComponent = New RadiusComponent(DirectCast(aSourceComponent, RadiusComponent))
                                                        'adjust to angle for the points
                                                        Dim AngleSetter As New VectorComponent
                                                        ' An arc piece keeps the input arc's center and
                                                        ' radius, and its StartAngle and EndAngle become the
                                                        ' directions from the center to this point and to
                                                        ' the candidate point.
                                                        AngleSetter.GenerateFromStartPointEndPoint(DirectCast(newComponent, RadiusComponent).CenterPoint, aComponent.SourcePoint)
                                                        DirectCast(newComponent, RadiusComponent).StartAngle = AngleSetter.Direction
                                                        AngleSetter.GenerateFromStartPointEndPoint(DirectCast(newComponent, RadiusComponent).CenterPoint, aPointComponentCandidate.SourcePoint)
                                                        DirectCast(newComponent, RadiusComponent).EndAngle = AngleSetter.Direction
                                                End Select

                                                If Not IsNothing(newComponent) Then
                                                    'does a component with this start and endpoint exist?
                                                    Dim StartPointMatch As Boolean = False
                                                    Dim endPointMatch As Boolean = False
                                                    ' A match in either direction counts, so a piece
                                                    ' built from the other end as (4,0)-(0,0) matches
                                                    ' (0,0)-(4,0). StartPointMatch means this point's
                                                    ' own list already has the piece; endPointMatch
                                                    ' means the result list already has it.
                                                    For Each pc As IComponent In aComponent.Components
                                                        If Math.Abs(newComponent.StartPoint.X - pc.StartPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.Y - pc.StartPoint.Y) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.X - pc.EndPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.Y - pc.EndPoint.Y) < 0.001 Or _
                                                        Math.Abs(newComponent.EndPoint.X - pc.StartPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.Y - pc.StartPoint.Y) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.X - pc.EndPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.Y - pc.EndPoint.Y) < 0.001 Then
                                                            StartPointMatch = True
                                                        End If
                                                    Next
                                                    For Each pc As IComponent In ReturnComponents
                                                        If Math.Abs(newComponent.StartPoint.X - pc.StartPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.Y - pc.StartPoint.Y) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.X - pc.EndPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.Y - pc.EndPoint.Y) < 0.001 Or _
                                                        Math.Abs(newComponent.EndPoint.X - pc.StartPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.EndPoint.Y - pc.StartPoint.Y) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.X - pc.EndPoint.X) < 0.001 And _
                                                        Math.Abs(newComponent.StartPoint.Y - pc.EndPoint.Y) < 0.001 Then
                                                            endPointMatch = True
                                                        End If
                                                    Next
                                                    ' The piece is added only to the current point's
                                                    ' list, never to the candidate's. Each point fills
                                                    ' its own list when its turn comes.
                                                    If StartPointMatch = False Then
                                                        aComponent.Components.Add(newComponent)
                                                        Processed = True
                                                    End If
                                                    If endPointMatch = False Then
                                                        ReturnComponents.Add(newComponent)
                                                        Processed = True
                                                    End If
                                                End If
                                                ' Once a new piece is recorded, the scan moves on to
                                                ' the next input piece through this point. Each
                                                ' input piece therefore adds at most one piece per
                                                ' point per pass.
                                                If Processed Then Exit For
                                            End If
                                        Next
                                        If Processed Then Exit For
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
                ' Several passes can be needed. A point lying on a single input piece gets A-B in
                ' the first pass; in the next pass A-B is already listed, so the scan goes on to
                ' A-C and the list reaches two.
                Complete = True
                For Each testPCPN As PointComponentsParing In DerivedComponents
                    If testPCPN.Components.Count < 2 Then
                        Complete = False
                        Exit For
                    End If
                Next
                ' The cap stops points that can never reach two pieces from looping forever; it
                ' allows at most 52 passes.
                If iterator > 50 Then Exit While
                iterator += 1
            End While

            Return ReturnComponents.ToArray
        End Function

#Region " Component Location Assgnment "

        ''' <summary>
        ''' Uses the chord-direction method for arcs, the same as passing True.
        ''' </summary>
        Public Shared Function AssignGenericComponentLocations(ByVal SourceComponents As IList(Of IComponent)) As Boolean
            Return AssignGenericComponentLocations(SourceComponents, True)
        End Function

        ''' <summary>
        ''' Sets ComponentLocation on the pieces passed in and always returns True. Pieces of other
        ''' types are left as they are.
        ''' </summary>
        Public Shared Function AssignGenericComponentLocations(ByVal SourceComponents As IList(Of IComponent), ByVal UseGenericRadiusCalculation As Boolean) As Boolean
            For Each aComponent As IComponent In SourceComponents
                Select Case aComponent.ComponentType
                    Case ComponentTypes.Line
                        Dim LineComponent As LineComponent = DirectCast(aComponent, LineComponent)

                        ' The vector's direction is expected to lie between 0 and 2 pi. A
                        ' direction outside that range, or within 0.0001 of none of the cases,
                        ' matches no branch and leaves ComponentLocation as it was.
                        With LineComponent.GetVector
                            If Math.Abs(.Direction) < 0.0001 Or Math.Abs(.Direction - (2 * Math.PI)) < 0.0001 Then
                                LineComponent.ComponentLocation = ComponentLocations.Head
                            ElseIf Math.Abs(.Direction - (Math.PI)) < 0.0001 Then
                                LineComponent.ComponentLocation = ComponentLocations.Sill
                            ElseIf Math.Abs(.Direction - (Math.PI / 2)) < 0.0001 Then
                                LineComponent.ComponentLocation = ComponentLocations.LeftSide
                            ElseIf Math.Abs(.Direction - ((3 * Math.PI / 2))) < 0.0001 Then
                                LineComponent.ComponentLocation = ComponentLocations.RightSide
                            ' The four exact directions are tested first with a 0.0001 margin, so
                            ' only directions clearly inside a quadrant reach these tests. For
                            ' example, pi/4 gives LeftHead and 5 pi/4 gives RightSill.
                            ElseIf .Direction > 0 And .Direction < (Math.PI / 2) Then
                                LineComponent.ComponentLocation = ComponentLocations.LeftHead
                            ElseIf .Direction > (Math.PI / 2) And .Direction < (Math.PI) Then
                                LineComponent.ComponentLocation = ComponentLocations.LeftSill
                            ElseIf .Direction > (Math.PI) And .Direction < ((3 * Math.PI / 2)) Then
                                LineComponent.ComponentLocation = ComponentLocations.RightSill
                            ElseIf .Direction > ((3 * Math.PI / 2)) And .Direction < (2 * Math.PI) Then
                                LineComponent.ComponentLocation = ComponentLocations.RightHead
                            End If
                        End With

                    Case ComponentTypes.Radius
                        If UseGenericRadiusCalculation Then
                            ' In generic mode, an arc is classified by the straight chord from its
                            ' start point to its end point, using a temporary line. The result is
                            ' then copied onto the arc.
                            Dim LineComponent As New LineComponent(aComponent.StartPoint, aComponent.EndPoint, False)

                            With LineComponent.GetVector
                                If Math.Abs(.Direction) < 0.0001 Or Math.Abs(.Direction - (2 * Math.PI)) < 0.0001 Then
                                    LineComponent.ComponentLocation = ComponentLocations.Head
                                ElseIf Math.Abs(.Direction - (Math.PI)) < 0.0001 Then
                                    LineComponent.ComponentLocation = ComponentLocations.Sill
                                ElseIf Math.Abs(.Direction - (Math.PI / 2)) < 0.0001 Then
                                    LineComponent.ComponentLocation = ComponentLocations.LeftSide
                                ElseIf Math.Abs(.Direction - ((3 * Math.PI / 2))) < 0.0001 Then
                                    LineComponent.ComponentLocation = ComponentLocations.RightSide
                                ElseIf .Direction > 0 And .Direction < (Math.PI / 2) Then
                                    LineComponent.ComponentLocation = ComponentLocations.LeftHead
                                ElseIf .Direction > (Math.PI / 2) And .Direction < (Math.PI) Then
                                    LineComponent.ComponentLocation = ComponentLocations.LeftSill
                                ElseIf .Direction > (Math.PI) And .Direction < ((3 * Math.PI / 2)) Then
                                    LineComponent.ComponentLocation = ComponentLocations.RightSill
                                ElseIf .Direction > ((3 * Math.PI / 2)) And .Direction < (2 * Math.PI) Then
                                    LineComponent.ComponentLocation = ComponentLocations.RightHead
                                End If
                            End With
                            aComponent.ComponentLocation = LineComponent.ComponentLocation
                        Else
                            Dim RadiusComponent As RadiusComponent = DirectCast(aComponent, RadiusComponent)

                            ' Otherwise the arc is classified by the quadrant or half returned by
                            ' GetRadiusLineOrientation, together with the sign of SweepAngle. A
                            ' sweep of 0 takes the non-positive branches.
                            Select Case RadiusComponent.GetRadiusLineOrientation()
                                Case RadiusComponent.RadiusComponentOrientations.TopRightQuadrantSegment
                                    'component resides on the bottom side of the circle
                                    If RadiusComponent.SweepAngle > 0 Then
                                        RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                    Else
                                        RadiusComponent.ComponentLocation = ComponentLocations.Head
                                    End If

                                Case RadiusComponent.RadiusComponentOrientations.TopLeftQuadrantSegment
                                    'component resides on the bottom side of the circle
                                    If RadiusComponent.SweepAngle > 0 Then
                                        RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                    Else
                                        RadiusComponent.ComponentLocation = ComponentLocations.Head
                                    End If

                                Case RadiusComponent.RadiusComponentOrientations.BottomLeftQuadrantSegment
                                    'component resides on the top side of the circle
                                    If RadiusComponent.SweepAngle > 0 Then
                                        RadiusComponent.ComponentLocation = ComponentLocations.Head
                                    Else
                                        RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                    End If

                                Case RadiusComponent.RadiusComponentOrientations.BottomRightQuadrantSegment
                                    'component resides on the top side of the circle
                                    If RadiusComponent.SweepAngle > 0 Then
                                        RadiusComponent.ComponentLocation = ComponentLocations.Head
                                    Else
                                        RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                    End If

                                ' For the top half and top pair of quadrants, every branch gives
                                ' Sill for a positive sweep and Head otherwise, so the distances
                                ' from pi/2 do not change the result. The bottom half case gives
                                ' Head and Sill the other way round.
                                Case RadiusComponent.RadiusComponentOrientations.TopHalfCircle, RadiusComponent.RadiusComponentOrientations.TR_TL_QuadrantSegment
                                    Dim HalfCircleAngle As Double = Math.PI / 2
                                    Dim DistanceFromStartHalfCircle As Double = Math.Abs(RadiusComponent.StartAngle - HalfCircleAngle)
                                    Dim DistanceFromEndHalfCircle As Double = Math.Abs(RadiusComponent.EndAngle - HalfCircleAngle)

                                    If RadiusComponent.SweepAngle > 0 Then
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            End If
                                        End If
                                    Else
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            End If
                                        End If
                                    End If

                                Case RadiusComponent.RadiusComponentOrientations.BottomHalfCircle, RadiusComponent.RadiusComponentOrientations.BL_BR_QuadrantSegment
                                    Dim HalfCircleAngle As Double = (3 * Math.PI / 2)
                                    Dim DistanceFromStartHalfCircle As Double = Math.Abs(RadiusComponent.StartAngle - HalfCircleAngle)
                                    Dim DistanceFromEndHalfCircle As Double = Math.Abs(RadiusComponent.EndAngle - HalfCircleAngle)

                                    If RadiusComponent.SweepAngle > 0 Then
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            End If
                                        End If
                                    Else
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            End If
                                        End If
                                    End If

                                ' The distances are measured from pi, and exactly equal distances
                                ' give LeftSide. For example, a start of pi/2 and an end of 3 pi/2
                                ' are both pi/2 away. With start 2.0 and end 4.0, the distances
                                ' are 1.14 and 0.86, so a positive sweep gives Head and a negative
                                ' sweep gives Sill.
                                Case RadiusComponent.RadiusComponentOrientations.LeftHalfCircle, RadiusComponent.RadiusComponentOrientations.TL_BL_QuadrantSegment
                                    Dim HalfCircleAngle As Double = Math.PI
                                    Dim DistanceFromStartHalfCircle As Double = Math.Abs(RadiusComponent.StartAngle - HalfCircleAngle)
                                    Dim DistanceFromEndHalfCircle As Double = Math.Abs(RadiusComponent.EndAngle - HalfCircleAngle)

                                    If RadiusComponent.SweepAngle > 0 Then
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.LeftSide
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            End If
                                        End If
                                    Else
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.LeftSide
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            End If
                                        End If
                                    End If

                                ' Distances are measured from the nearer of 0 and 2 pi, and equal
                                ' distances give RightSide. Otherwise, with a positive sweep, a
                                ' start farther from that than the end gives Sill and the reverse
                                ' gives Head; a negative sweep swaps those.
                                Case RadiusComponent.RadiusComponentOrientations.RightHalfCircle, RadiusComponent.RadiusComponentOrientations.BR_TR_QuadrantSegment
                                    Dim HalfCircleAngle As Double = 2 * Math.PI
                                    Dim DistanceFromStartHalfCircle As Double = Math.Min(Math.Abs(RadiusComponent.StartAngle - HalfCircleAngle), Math.Abs(RadiusComponent.StartAngle))
                                    Dim DistanceFromEndHalfCircle As Double = Math.Min(Math.Abs(RadiusComponent.EndAngle - HalfCircleAngle), Math.Abs(RadiusComponent.EndAngle))

                                    If RadiusComponent.SweepAngle > 0 Then
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.RightSide
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            End If
                                        End If
                                    Else
                                        If DistanceFromStartHalfCircle = DistanceFromEndHalfCircle Then
                                            RadiusComponent.ComponentLocation = ComponentLocations.RightSide
                                        Else
                                            If DistanceFromStartHalfCircle > DistanceFromEndHalfCircle Then
                                                RadiusComponent.ComponentLocation = ComponentLocations.Head
                                            Else
                                                RadiusComponent.ComponentLocation = ComponentLocations.Sill
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                End Select
            Next
            ' The result does not depend on the input; callers learn nothing from it beyond the
            ' call having finished.
            Return True
        End Function

#End Region

    End Class
End Class
