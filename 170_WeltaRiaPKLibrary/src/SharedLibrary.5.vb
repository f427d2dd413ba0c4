' Geometry helpers for drawing components: counting which lines and arcs each point lies on,
' rebuilding the piece of a component that runs between two points sharing it, labelling
' components with a ComponentLocation from their direction, testing whether a point is inside a
' polygon, picking extreme points from a set, and joining each vertex of one shape to the nearest
' vertex of another. Every function is Shared and the class holds no fields, so nothing is kept
' between calls and results pass only through arguments and return values.
' AssignGenericComponentLocations changes the components it is given in place. Tolerances differ
' by task: 1e-6 rad for collinearity, 1e-4 rad for direction matching, and 0.001 for coordinate
' comparisons.
Imports System.Xml.Serialization

Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary

    Partial Public Class DrawingHelpers
        Inherits VSACommon


        ''' <summary>
        ''' Returns one pair per input point, holding the point and the number of components it lies
        ''' on. A Line counts when the point is collinear with its start and end. A Radius is
        ''' reduced to its chord (start point to end point) and tested the same way. Components of
        ''' any other type are never counted. The work is points × components vector builds, with
        ''' nothing cached between points.
        ''' </summary>
        Public Shared Function GetPointOverlapParings(ByVal SourcePoints As PointD(), ByVal SourceComponents As IComponent()) As KeyValuePair(Of PointD, Integer)()
            Dim PointCountList As New List(Of KeyValuePair(Of PointD, Integer))
            Dim Count As Integer
            For Each SourcePoint As PointD In SourcePoints
                ' The count restarts for each point, so a component is counted once per point and
                ' never carried over to the next point.
                Count = 0
                For Each SourceComponent As IComponent In SourceComponents
                    Select Case SourceComponent.ComponentType
                        Case ComponentTypes.Line
                            Dim RefVector As New VectorComponent
                            Dim TestVector As New VectorComponent
                            RefVector.GenerateFromStartPointEndPoint(SourceComponent.StartPoint, SourceComponent.EndPoint)
                            TestVector.GenerateFromStartPointEndPoint(SourceComponent.StartPoint, SourcePoint)
                            ' Adding 2π before Mod keeps the difference non-negative when both
                            ' directions lie in 0 to 2π, since VB's Mod takes the dividend's sign.
                            ' Example: test 0.1 and reference 6.2 give 0.1 − 6.2 + 6.283 ≈ 0.183.
                            ' The reverse, test 6.2 and reference 0.1, gives 12.383 Mod 6.283 ≈
                            ' 6.1.
                            Select Case (TestVector.Direction - RefVector.Direction + 2 * Math.PI) Mod (2 * Math.PI)
                                ' A point counts when its direction from the start point, taken
                                ' relative to the reference direction within 0 to 2π, is at most
                                ' 1e-6, or at least π minus 1e-6. The 1e-6 lets points lying exactly
                                ' on the line pass despite rounding.
                                Case Is <= 0.000001, Is >= Math.PI - 0.000001
                                    Count += 1
                            End Select
                        Case ComponentTypes.Radius
                            Dim RefVector As New VectorComponent
                            Dim TestVector As New VectorComponent
                            ' The arc is replaced by the straight line from its start point to its
                            ' end point, so the test below checks the chord's line and not the
                            ' curve.
                            Dim RefLine As New LineComponent(SourceComponent.StartPoint, SourceComponent.EndPoint)
                            Dim ExtensionVector As New VectorComponent
                            ExtensionVector.GenerateFromStartPointEndPoint(RefLine.StartPoint, RefLine.EndPoint)
                            ' The chord's direction is reused with magnitude 10000, and the end
                            ' point is pushed that far further along the chord. This moves the
                            ' reference base well outside the chord, so points between the two arc
                            ' ends give a clear direction from it.
                            ExtensionVector.GenerateFromMagnitudeAndDirection(10000, ExtensionVector.Direction)
                            RefLine.EndPoint = ExtensionVector.GetDestinationPoint(RefLine.EndPoint)
                            ' Adding π reverses the direction, so the start point is pushed 10000
                            ' units back the other way. The extended line then reaches 10000 units
                            ' past each end of the chord.
                            ExtensionVector.GenerateFromMagnitudeAndDirection(10000, ExtensionVector.Direction + Math.PI)
                            RefLine.StartPoint = ExtensionVector.GetDestinationPoint(RefLine.StartPoint)
                            ' The arc's StartAngle picks which extended end is the base. Below π,
                            ' vectors run from the extended end back toward the extended start.
                            ' Otherwise they run from the extended start forward. Both test and
                            ' reference vectors share the chosen base, so the angle comparison
                            ' below stays consistent.
                            If DirectCast(SourceComponent, RadiusComponent).StartAngle < Math.PI Then
                                RefVector.GenerateFromStartPointEndPoint(RefLine.EndPoint, RefLine.StartPoint)
                                TestVector.GenerateFromStartPointEndPoint(RefLine.EndPoint, SourcePoint)
                            Else
                                RefVector.GenerateFromStartPointEndPoint(RefLine.StartPoint, RefLine.EndPoint)
                                TestVector.GenerateFromStartPointEndPoint(RefLine.StartPoint, SourcePoint)
                            End If
                            ' The same angular window as the Line case is used, now measured from
                            ' the extended chord end picked above.
                            Select Case (TestVector.Direction - RefVector.Direction + 2 * Math.PI) Mod (2 * Math.PI)
                                Case Is <= 0.000001, Is >= Math.PI - 0.000001
                                    Count += 1
                            End Select
                    End Select
                Next
                ' Points that lie on no component are still added with a count of 0. The result
                ' therefore has the same length and order as SourcePoints.
                PointCountList.Add(New KeyValuePair(Of PointD, Integer)(SourcePoint, Count))
            Next
            Return PointCountList.ToArray
        End Function
        ''' <summary>
        ''' Takes pairings of a point with the components touching it and returns new components,
        ''' each one the part of an original component that runs between two points sharing that
        ''' same component object. A working list mirrors the input points with empty component
        ''' lists. It fills up until every point has at least two pieces or the pass limit is
        ''' reached. GeneratedComponents holds each piece once, matched on endpoints in either
        ''' direction.
        ''' </summary>
        Private Shared Function NewGetParedComponents(ByVal PointComponentParings As PointComponentsParing(), ByVal RawComponents As IComponent()) As IComponent()
            Dim GeneratedComponents As New List(Of IComponent)
            Dim PointComponentsParings As New List(Of PointComponentsParing)
            Dim StopLoop As Boolean = False
            Dim LoopCount As Integer = 0
            For Each PointComponentParing As PointComponentsParing In PointComponentParings
                ' The working pairing keeps the source point but gets a fresh empty list. Pieces
                ' are added to this new list, and the input pairings are only read from.
                Dim NewPointComponentsParing As New PointComponentsParing(PointComponentParing.SourcePoint, New List(Of IComponent))
                PointComponentsParings.Add(NewPointComponentsParing)
            Next
            ' Passes repeat because a point may only gain its second piece after later points in
            ' the list have been linked. StopLoop is re-evaluated at the end of each pass.
            Do Until StopLoop = True
                For Each PointComponentsParing As PointComponentsParing In PointComponentsParings
                    ' Only points that still have fewer than two pieces look for new links. A
                    ' point that already has two is left alone in later passes.
                    If PointComponentsParing.Components.Count < 2 Then
                        Dim TrueParing As PointComponentsParing = Nothing
                        For Each PointComponentParing As PointComponentsParing In PointComponentParings
                            ' The matching input pairing is found by comparing points with
                            ' PointD's = operator, and the first match wins. Duplicate points in
                            ' the input therefore all read the components of the first one.
                            If PointComponentParing.SourcePoint = PointComponentsParing.SourcePoint Then
                                TrueParing = PointComponentParing
                                Exit For
                            End If
                        Next
                        If IsNothing(TrueParing) = False Then
                            For Each SourceComponent As IComponent In TrueParing.Components
                                For Each TestParing As PointComponentsParing In PointComponentsParings
                                    ' A point is never linked to itself. The two pairings are
                                    ' compared by their position in the working list.
                                    If PointComponentsParings.IndexOf(PointComponentsParing) = PointComponentsParings.IndexOf(TestParing) Then
                                        Continue For
                                    Else
                                        Dim LinkFound As Boolean = False
                                        Dim TrueTestParing As PointComponentsParing = Nothing
                                        For Each PointComponentParing As PointComponentsParing In PointComponentParings
                                            If PointComponentParing.SourcePoint = TestParing.SourcePoint Then
                                                TrueTestParing = PointComponentParing
                                                Exit For
                                            End If
                                        Next
                                        For Each TestSourceComponent As IComponent In TrueTestParing.Components
                                            ' The link needs the very same component object in
                                            ' both input pairings (Is compares references). Two
                                            ' separate but identical components at the two points
                                            ' do not link.
                                            If SourceComponent Is TestSourceComponent Then
                                                Dim NewComponent As IComponent = Nothing
                                                Select Case SourceComponent.ComponentType
                                                    Case ComponentTypes.Line
                                                        ' The line piece is a copy of the original with its
                                                        ' ends moved onto the two linked points. The start
                                                        ' is the point being filled and the end is the other
                                                        ' point.
                                                        NewComponent = New LineComponent(SourceComponent)
                                                        NewComponent.StartPoint = PointComponentsParing.SourcePoint
                                                        NewComponent.EndPoint = TestParing.SourcePoint
                                                    Case ComponentTypes.Radius
                                                        ' The arc piece keeps the original's center. Its
                                                        ' start and end angles are the directions from that
                                                        ' center to the point being filled and to the other
                                                        ' point.
                                                        NewComponent = New RadiusComponent(SourceComponent)
                                                        Dim TestVector As New VectorComponent
                                                        TestVector.GenerateFromStartPointEndPoint(CType(NewComponent, RadiusComponent).CenterPoint, PointComponentsParing.SourcePoint)
                                                        CType(NewComponent, RadiusComponent).StartAngle = TestVector.Direction
                                                        TestVector.GenerateFromStartPointEndPoint(CType(NewComponent, RadiusComponent).CenterPoint, TestParing.SourcePoint)
                                                        CType(NewComponent, RadiusComponent).EndAngle = TestVector.Direction
                                                End Select
                                                If IsNothing(NewComponent) = False Then
                                                    Dim SkipA As Boolean = False
                                                    Dim SkipB As Boolean = False
                                                    For Each SourcePairComponent As IComponent In PointComponentsParing.Components
                                                        ' A piece matches an existing one when both ends
                                                        ' agree within 0.001 on X and Y, in the same or the
                                                        ' swapped order. Example: (0,0)–(5,0) matches
                                                        ' (5.0005,0)–(0,0), so it is skipped.
                                                        If (Math.Abs(NewComponent.StartPoint.X - SourcePairComponent.StartPoint.X) < 0.001 And Math.Abs(NewComponent.StartPoint.Y - SourcePairComponent.StartPoint.Y) < 0.001 And Math.Abs(NewComponent.EndPoint.X - SourcePairComponent.EndPoint.X) < 0.001 And Math.Abs(NewComponent.EndPoint.Y - SourcePairComponent.EndPoint.Y) < 0.001) _
                                                        Or (Math.Abs(NewComponent.EndPoint.X - SourcePairComponent.StartPoint.X) < 0.001 And Math.Abs(NewComponent.EndPoint.Y - SourcePairComponent.StartPoint.Y) < 0.001 And Math.Abs(NewComponent.StartPoint.X - SourcePairComponent.EndPoint.X) < 0.001 And Math.Abs(NewComponent.StartPoint.Y - SourcePairComponent.EndPoint.Y) < 0.001) Then
                                                            SkipA = True
                                                        End If
                                                    Next
                                                    For Each SourceGeneratedComponent As IComponent In GeneratedComponents
                                                        If (Math.Abs(NewComponent.StartPoint.X - SourceGeneratedComponent.StartPoint.X) < 0.001 And Math.Abs(NewComponent.StartPoint.Y - SourceGeneratedComponent.StartPoint.Y) < 0.001 And Math.Abs(NewComponent.EndPoint.X - SourceGeneratedComponent.EndPoint.X) < 0.001 And Math.Abs(NewComponent.EndPoint.Y - SourceGeneratedComponent.EndPoint.Y) < 0.001) _
                                                        Or (Math.Abs(NewComponent.EndPoint.X - SourceGeneratedComponent.StartPoint.X) < 0.001 And Math.Abs(NewComponent.EndPoint.Y - SourceGeneratedComponent.StartPoint.Y) < 0.001 And Math.Abs(NewComponent.StartPoint.X - SourceGeneratedComponent.EndPoint.X) < 0.001 And Math.Abs(NewComponent.StartPoint.Y - SourceGeneratedComponent.EndPoint.Y) < 0.001) Then
                                                            SkipB = True
                                                        End If
                                                    Next
                                                    ' SkipA guards this point's own list, and SkipB
                                                    ' guards the shared output. A piece can be skipped
                                                    ' for one and still be added to the other, and the
                                                    ' same object may land in both lists.
                                                    If SkipA = False Then
                                                        PointComponentsParing.Components.Add(NewComponent)
                                                        LinkFound = True
                                                    End If
                                                    If SkipB = False Then
                                                        GeneratedComponents.Add(NewComponent)
                                                        LinkFound = True
                                                    End If
                                                End If
                                                ' After the first piece that adds anything, the
                                                ' search for this source component stops. The next
                                                ' component of the point is tried next, so each
                                                ' component adds at most one piece per pass.
                                                If LinkFound = True Then Exit For
                                            End If
                                        Next
                                        If LinkFound = True Then Exit For
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
                ' The pass ends the loop only if every working pairing now holds at least two
                ' pieces. One short point is enough to keep it going.
                StopLoop = True
                For Each PointComponentsParing As PointComponentsParing In PointComponentsParings
                    If PointComponentsParing.Components.Count < 2 Then
                        StopLoop = False
                        Exit For
                    End If
                Next
                ' LoopCount is checked before it is incremented, so it reads 0 after the first
                ' pass and the loop exits after at most 52 passes even if some points stay short.
                If LoopCount > 50 Then Exit Do
                LoopCount += 1
            Loop
            ' Only the deduplicated pieces are returned. The per-point working lists are thrown
            ' away.
            Return GeneratedComponents.ToArray
        End Function
        ''' <summary>
        ''' Same as the two-argument overload with UseGenericRadiusCalculation set to True, so arcs
        ''' are labelled by their chord's direction.
        ''' </summary>
        Public Shared Function AssignGenericComponentLocations(ByVal SourceComponents As IComponent()) As Boolean
            Return AssignGenericComponentLocations(SourceComponents, True)
        End Function
        ''' <summary>
        ''' Sets ComponentLocation on the components in place and always returns True. A line's
        ''' direction is assumed to lie between 0 and 2π; a direction outside that range matches no
        ''' branch and keeps its old location.
        ''' </summary>
        Public Shared Function AssignGenericComponentLocations(ByVal SourceComponents As IComponent(), ByVal UseGenericRadiusCalculation As Boolean) As Boolean
            For Each SourceComponent As IComponent In SourceComponents
                Select Case SourceComponent.ComponentType
                    Case ComponentTypes.Line
                        ' An implicit narrowing conversion from IComponent. It throws at run time
                        ' if an object reports ComponentTypes.Line but is not a LineComponent.
                        Dim TrueComponent As LineComponent = SourceComponent
                        Dim LineVector As VectorComponent = TrueComponent.GetVector
                        ' Exact axis directions are matched first within 1e-4 rad, so a direction
                        ' of 0.00005 is Head and not LeftHead. Both 0 and 2π count as Head because
                        ' either can mean the same heading.
                        If Math.Abs(LineVector.Direction) < 0.0001 Or Math.Abs(LineVector.Direction - (2 * Math.PI)) < 0.0001 Then
                            TrueComponent.ComponentLocation = ComponentLocations.Head
                        ElseIf Math.Abs(LineVector.Direction - Math.PI) < 0.0001 Then
                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                        ElseIf Math.Abs(LineVector.Direction - (Math.PI / 2)) < 0.0001 Then
                            TrueComponent.ComponentLocation = ComponentLocations.LeftSide
                        ElseIf Math.Abs(LineVector.Direction - (3.0 * Math.PI / 2)) < 0.0001 Then
                            TrueComponent.ComponentLocation = ComponentLocations.RightSide
                        ElseIf LineVector.Direction > 0 And LineVector.Direction < (Math.PI / 2) Then
                            TrueComponent.ComponentLocation = ComponentLocations.LeftHead
                        ElseIf LineVector.Direction > (Math.PI / 2) And LineVector.Direction < Math.PI Then
                            TrueComponent.ComponentLocation = ComponentLocations.LeftSill
                        ElseIf LineVector.Direction > Math.PI And LineVector.Direction < (3 * Math.PI / 2) Then
                            TrueComponent.ComponentLocation = ComponentLocations.RightSill
                        ElseIf LineVector.Direction > (3 * Math.PI / 2) And LineVector.Direction < (2 * Math.PI) Then
                            TrueComponent.ComponentLocation = ComponentLocations.RightHead
                        End If
                    Case ComponentTypes.Radius
                        If UseGenericRadiusCalculation = True Then
                            ' In the generic mode the arc is labelled as if it were the straight
                            ' line from its start point to its end point, using the same direction
                            ' table as for lines.
                            Dim TrueComponent As New LineComponent(SourceComponent.StartPoint, SourceComponent.EndPoint)
                            ' The arc's current location is copied onto the temporary line first.
                            ' If no direction branch matches, the write-back below then returns
                            ' the old value and leaves the arc unchanged.
                            TrueComponent.ComponentLocation = DirectCast(SourceComponent, RadiusComponent).ComponentLocation
                            Dim LineVector As VectorComponent = TrueComponent.GetVector
                            If Math.Abs(LineVector.Direction) < 0.0001 Or Math.Abs(LineVector.Direction - (2 * Math.PI)) < 0.0001 Then
                                TrueComponent.ComponentLocation = ComponentLocations.Head
                            ElseIf Math.Abs(LineVector.Direction - Math.PI) < 0.0001 Then
                                TrueComponent.ComponentLocation = ComponentLocations.Sill
                            ElseIf Math.Abs(LineVector.Direction - (Math.PI / 2)) < 0.0001 Then
                                TrueComponent.ComponentLocation = ComponentLocations.LeftSide
                            ElseIf Math.Abs(LineVector.Direction - (3.0 * Math.PI / 2)) < 0.0001 Then
                                TrueComponent.ComponentLocation = ComponentLocations.RightSide
                            ElseIf LineVector.Direction > 0 And LineVector.Direction < (Math.PI / 2) Then
                                TrueComponent.ComponentLocation = ComponentLocations.LeftHead
                            ElseIf LineVector.Direction > (Math.PI / 2) And LineVector.Direction < Math.PI Then
                                TrueComponent.ComponentLocation = ComponentLocations.LeftSill
                            ElseIf LineVector.Direction > Math.PI And LineVector.Direction < (3 * Math.PI / 2) Then
                                TrueComponent.ComponentLocation = ComponentLocations.RightSill
                            ElseIf LineVector.Direction > (3 * Math.PI / 2) And LineVector.Direction < (2 * Math.PI) Then
                                TrueComponent.ComponentLocation = ComponentLocations.RightHead
                            End If
                            ' Only the label is copied back. The temporary line is discarded and
                            ' the arc's geometry is not touched.
                            DirectCast(SourceComponent, RadiusComponent).ComponentLocation = TrueComponent.ComponentLocation
                        Else
                            Dim TrueComponent As RadiusComponent = SourceComponent
                            ' Here the arc is labelled by the orientation reported by
                            ' GetRadiusLineOrientation and by the sign of its sweep. An
                            ' orientation not matched by any Case below leaves ComponentLocation
                            ' unchanged.
                            Select Case TrueComponent.GetRadiusLineOrientation
                                Case RadiusComponent.RadiusComponentOrientations.TopRightQuadrantSegment
                                    ' For single-quadrant arcs only the sweep sign matters. In the
                                    ' two top quadrants a positive sweep gives Sill and otherwise
                                    ' Head, and the two bottom quadrants give the opposite.
                                    If TrueComponent.SweepAngle > 0 Then
                                        TrueComponent.ComponentLocation = ComponentLocations.Sill
                                    Else
                                        TrueComponent.ComponentLocation = ComponentLocations.Head
                                    End If
                                Case RadiusComponent.RadiusComponentOrientations.TopLeftQuadrantSegment
                                    If TrueComponent.SweepAngle > 0 Then
                                        TrueComponent.ComponentLocation = ComponentLocations.Sill
                                    Else
                                        TrueComponent.ComponentLocation = ComponentLocations.Head
                                    End If
                                Case RadiusComponent.RadiusComponentOrientations.BottomLeftQuadrantSegment
                                    If TrueComponent.SweepAngle > 0 Then
                                        TrueComponent.ComponentLocation = ComponentLocations.Head
                                    Else
                                        TrueComponent.ComponentLocation = ComponentLocations.Sill
                                    End If
                                Case RadiusComponent.RadiusComponentOrientations.BottomRightQuadrantSegment
                                    If TrueComponent.SweepAngle > 0 Then
                                        TrueComponent.ComponentLocation = ComponentLocations.Head
                                    Else
                                        TrueComponent.ComponentLocation = ComponentLocations.Sill
                                    End If
                                ' StartDiff and EndDiff are worked out, but all three branches
                                ' under each sweep sign set the same value. The result is Sill for
                                ' a positive sweep and Head otherwise.
                                Case RadiusComponent.RadiusComponentOrientations.TopHalfCircle, RadiusComponent.RadiusComponentOrientations.TR_TL_QuadrantSegment
                                    Dim StartDiff As Double
                                    Dim EndDiff As Double
                                    Dim StraightAngle As Double = Math.PI / 2
                                    StartDiff = Math.Abs(TrueComponent.StartAngle - StraightAngle)
                                    EndDiff = Math.Abs(TrueComponent.EndAngle - StraightAngle)
                                    ' A sweep of exactly 0 is not greater than 0 and so takes the
                                    ' Else branch, like a negative sweep.
                                    If TrueComponent.SweepAngle > 0 Then
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        End If
                                    Else
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        End If
                                    End If
                                Case RadiusComponent.RadiusComponentOrientations.BottomHalfCircle, RadiusComponent.RadiusComponentOrientations.BL_BR_QuadrantSegment
                                    Dim StartDiff As Double
                                    Dim EndDiff As Double
                                    ' Mirrors the top case with the angles measured from 3π/2.
                                    ' Every positive sweep gives Head and every other sweep gives
                                    ' Sill.
                                    Dim StraightAngle As Double = 3 * Math.PI / 2
                                    StartDiff = Math.Abs(TrueComponent.StartAngle - StraightAngle)
                                    EndDiff = Math.Abs(TrueComponent.EndAngle - StraightAngle)
                                    If TrueComponent.SweepAngle > 0 Then
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        End If
                                    Else
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        End If
                                    End If
                                ' The start and end angles are each measured from π, and which end
                                ' lies farther from π decides between Head and Sill. Example with
                                ' a positive sweep: start 2.0 and end 4.0 give StartDiff ≈ 1.14
                                ' and EndDiff ≈ 0.86, so StartDiff is larger and the arc becomes
                                ' Head.
                                Case RadiusComponent.RadiusComponentOrientations.LeftHalfCircle, RadiusComponent.RadiusComponentOrientations.TL_BL_QuadrantSegment
                                    Dim StartDiff As Double
                                    Dim EndDiff As Double
                                    Dim StraightAngle As Double = Math.PI
                                    StartDiff = Math.Abs(TrueComponent.StartAngle - StraightAngle)
                                    EndDiff = Math.Abs(TrueComponent.EndAngle - StraightAngle)
                                    If TrueComponent.SweepAngle > 0 Then
                                        ' The equality is exact on doubles, so LeftSide is chosen
                                        ' only when both ends are the same distance from π to the
                                        ' last bit. Near-symmetric arcs fall into Head or Sill.
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.LeftSide
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        End If
                                    Else
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.LeftSide
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        End If
                                    End If
                                Case RadiusComponent.RadiusComponentOrientations.RightHalfCircle, RadiusComponent.RadiusComponentOrientations.BR_TR_QuadrantSegment
                                    Dim StartDiff As Double
                                    Dim EndDiff As Double
                                    ' Distances are measured to the nearer of 0 and 2π. An end at
                                    ' 0.1 rad therefore has a distance of 0.1, while an end at 6.2
                                    ' rad has about 0.08.
                                    Dim StraightAngle As Double = 2 * Math.PI
                                    StartDiff = Math.Min(Math.Abs(TrueComponent.StartAngle - StraightAngle), Math.Abs(TrueComponent.StartAngle))
                                    EndDiff = Math.Min(Math.Abs(TrueComponent.EndAngle - StraightAngle), Math.Abs(TrueComponent.EndAngle))
                                    ' Example with a positive sweep: start 5.5 and end 0.5 give
                                    ' StartDiff = min(0.783, 5.5) = 0.783 and EndDiff = min(5.783,
                                    ' 0.5) = 0.5. StartDiff is larger, so the arc becomes Sill.
                                    ' With a non-positive sweep the same ends would give Head.
                                    If TrueComponent.SweepAngle > 0 Then
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.RightSide
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        End If
                                    Else
                                        If StartDiff = EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.RightSide
                                        ElseIf StartDiff > EndDiff Then
                                            TrueComponent.ComponentLocation = ComponentLocations.Head
                                        Else
                                            TrueComponent.ComponentLocation = ComponentLocations.Sill
                                        End If
                                    End If
                            End Select
                        End If
                End Select
            Next
            Return True
        End Function
        ''' <summary>
        ''' Ray-casting test: counts how many polygon edges a ray from TestPoint toward +X crosses,
        ''' and an odd count means inside. SourcePoints are the vertices in order, and the last
        ''' vertex is joined back to the first automatically. Points lying exactly on an edge can
        ''' come out either way.
        ''' </summary>
        Public Shared Function IsPointInPolygon(ByVal SourcePoints As PointD(), ByVal TestPoint As PointD) As Boolean
            Dim Counter As Integer = 0
            Dim xinters As Double = 0
            ' An empty SourcePoints array makes this index throw IndexOutOfRangeException.
            Dim P1 As PointD = SourcePoints(0)
            Dim P2 As PointD
            For i As Integer = 1 To SourcePoints.Length
                ' On the last step i equals Length, so i Mod Length is 0 and the closing edge from
                ' the last vertex back to the first is tested.
                P2 = SourcePoints(i Mod SourcePoints.Length)
                ' The range is open below and closed above, so a vertex shared by two edges at the
                ' test height counts for only one of them and does not add a double crossing.
                If TestPoint.Y > Math.Min(P1.Y, P2.Y) Then
                    If TestPoint.Y <= Math.Max(P1.Y, P2.Y) Then
                        If TestPoint.X <= Math.Max(P1.X, P2.X) Then
                            ' Horizontal edges are skipped, both because the ray runs along them
                            ' and to avoid dividing by zero below.
                            If P1.Y <> P2.Y Then
                                ' xinters is the X where the edge crosses the test point's height,
                                ' found by linear interpolation between P1 and P2.
                                xinters = (TestPoint.Y - P1.Y) * (P2.X - P1.X) / (P2.Y - P1.Y) + P1.X
                                ' For a vertical edge xinters is just P1.X. The X <= Max test
                                ' above has already put the point on or left of it, so the
                                ' crossing is counted at once.
                                If P1.X = P2.X Or TestPoint.X <= xinters Then
                                    Counter += 1
                                End If
                            End If
                        End If
                    End If
                End If
                P1 = P2
            Next
            ' Example: square (0,0),(2,0),(2,2),(0,2) with test point (1,1). Only the edge
            ' (2,0)–(2,2) passes every check, so Counter = 1 is odd and the result is True.
            If Counter Mod 2 = 0 Then
                Return False
            Else
                Return True
            End If
        End Function
        Public Shared Function GetAllPointDetails(ByVal SourceShapes As AAdvacnedDrawingParametric()) As ExtendedPointDetails()
            Dim ExtendedPointDetailsCollection As New List(Of ExtendedPointDetails)
            For Each SourceShape As AAdvacnedDrawingParametric In SourceShapes
            Next
            Return ExtendedPointDetailsCollection.ToArray
        End Function
        ''' <summary>
        ''' Returns the point with the smallest Y, and among Ys within 0.001 of each other the one
        ''' with the smallest X. Example: (3,1), (1,1.0005), (2,5) gives (3,1) first. Then
        ''' (1,1.0005) is within 0.001 in Y with a smaller X, so it wins.
        ''' </summary>
        Public Shared Function GetBottomLeftPoint(ByVal SourcePoints As PointD()) As PointD
            ' The seed has Single.MaxValue coordinates, so any real point replaces it. An empty
            ' array returns this seed point itself.
            Dim TestPoint As New PointD(Single.MaxValue, Single.MaxValue)
            For Each SourcePoint As PointD In SourcePoints
                ' Ties are judged against the current best and not against a fixed minimum. A
                ' chain of Ys each less than 0.001 apart can therefore let the result drift
                ' slightly upward in Y.
                If Math.Abs(SourcePoint.Y - TestPoint.Y) < 0.001 Then
                    If SourcePoint.X < TestPoint.X Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y < TestPoint.Y Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Smallest Y, and among Ys within 0.001 the largest X. The seed starts at the lowest X and
        ''' highest Y so that any point replaces it, and an empty array returns the seed.
        ''' </summary>
        Public Shared Function GetBottomRightPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MinValue, Single.MaxValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.Y - TestPoint.Y) < 0.001 Then
                    If SourcePoint.X > TestPoint.X Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y < TestPoint.Y Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Largest Y, and among Ys within 0.001 the smallest X. An empty array returns the seed of
        ''' maximum X and minimum Y.
        ''' </summary>
        Public Shared Function GetTopLeftPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MaxValue, Single.MinValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.Y - TestPoint.Y) < 0.001 Then
                    If SourcePoint.X < TestPoint.X Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y > TestPoint.Y Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Largest Y, and among Ys within 0.001 the largest X. An empty array returns the seed with
        ''' both coordinates at Single.MinValue.
        ''' </summary>
        Public Shared Function GetTopRightPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MinValue, Single.MinValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.Y - TestPoint.Y) < 0.001 Then
                    If SourcePoint.X > TestPoint.X Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y > TestPoint.Y Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Smallest X, and among Xs within 0.001 the largest Y. Here X is the main key and Y only
        ''' breaks ties, the reverse of the four functions above.
        ''' </summary>
        Public Shared Function GetLeftTopPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MaxValue, Single.MinValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.X - TestPoint.X) < 0.001 Then
                    If SourcePoint.Y > TestPoint.Y Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X < TestPoint.X Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Smallest X, and among Xs within 0.001 the smallest Y. An empty array returns the seed
        ''' with both coordinates at Single.MaxValue.
        ''' </summary>
        Public Shared Function GetLeftBottomPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MaxValue, Single.MaxValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.X - TestPoint.X) < 0.001 Then
                    If SourcePoint.Y < TestPoint.Y Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X < TestPoint.X Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Largest X, and among Xs within 0.001 the largest Y. An empty array returns the seed with
        ''' both coordinates at Single.MinValue.
        ''' </summary>
        Public Shared Function GetRightTopPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MinValue, Single.MinValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.X - TestPoint.X) < 0.001 Then
                    If SourcePoint.Y > TestPoint.Y Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X > TestPoint.X Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Largest X, and among Xs within 0.001 the smallest Y. An empty array returns the seed of
        ''' minimum X and maximum Y.
        ''' </summary>
        Public Shared Function GetRightBottomPoint(ByVal SourcePoints As PointD()) As PointD
            Dim TestPoint As New PointD(Single.MinValue, Single.MaxValue)
            For Each SourcePoint As PointD In SourcePoints
                If Math.Abs(SourcePoint.X - TestPoint.X) < 0.001 Then
                    If SourcePoint.Y < TestPoint.Y Then
                        TestPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X > TestPoint.X Then
                    TestPoint = SourcePoint
                End If
            Next
            Return TestPoint
        End Function
        ''' <summary>
        ''' Returns one line per vertex of ShapeA, running from that vertex to the nearest vertex of
        ''' ShapeB. The result has as many lines as ShapeA has vertices, in the order
        ''' GetAllVerticies returns them.
        ''' </summary>
        Public Shared Function GetLinkingLines(ByVal ShapeA As AAdvacnedDrawingParametric, ByVal ShapeB As AAdvacnedDrawingParametric) As LineComponent()
            Dim LinkingLines As New List(Of LineComponent)
            For Each SourcePoint As PointD In ShapeA.GetAllVerticies
                ' The starting line is 20000 units long, so any ShapeB vertex closer than that
                ' replaces it. If ShapeB has no vertices, or none is closer, this placeholder line
                ' from (-10000,0) to (10000,0) is what gets added.
                Dim ReferenceLine As New LineComponent(New PointD(-10000, 0), New PointD(10000, 0))
                For Each TestPoint As PointD In ShapeB.GetAllVerticies
                    Dim testVector As New VectorComponent
                    testVector.GenerateFromStartPointEndPoint(SourcePoint, TestPoint)
                    ' The comparison is strict, so when two ShapeB vertices are equally near, the
                    ' first one found is kept.
                    If testVector.Magnitude < ReferenceLine.Length Then
                        ReferenceLine.StartPoint = New PointD(SourcePoint.X, SourcePoint.Y)
                        ReferenceLine.EndPoint = New PointD(TestPoint.X, TestPoint.Y)
                    End If
                Next
                ' A new ReferenceLine is made for each ShapeA vertex, so every entry in the list
                ' is a separate line object.
                LinkingLines.Add(ReferenceLine)
            Next
            Return LinkingLines.ToArray
        End Function
    End Class
End Class
