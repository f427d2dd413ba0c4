' Builds the drawable outline of a surround around an opening, and supplies the geometry and
' rounding helpers it relies on. DrawSurround asks GetCompSegments to tag each segment of the
' opening with an orientation chosen by shape and segment count. It then runs CalcCompLengths
' twice to get the two offset edges of the surround band, pairs each segment of one edge with its
' counterpart on the other, and returns one closed grille bar per pair; it can also hand back one
' edge as a plain segment list. GetOAValues and GetOAMeasurements reduce a set of segments to its
' overall start, end, width and height. The MathHelpers functions snap a value to a multiple of a
' tolerance in a chosen direction and then trim it to the tolerance's decimal places.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports ZALDETIA.CommonLibrary


Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary


#Region "Nested Classes"
    ''' <summary>
    ''' Class to handle methods to calculate component lengths
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

#Region "Constants"
#End Region

#Region "Enums"
        ''' <summary>
        ''' Three integer-backed choices; the explicit values keep each member's number fixed
        ''' wherever the enum is stored or compared as an Integer.
        ''' </summary>
        Public Enum OuterPrimeMethod As Integer
            RenderControl = 0
            ImprovedAdp = 1
            Clipper = 2
        End Enum
#End Region

#Region "Interior Grille (Open Areas) Methods"
        ''' <summary>
        ''' Returns one GrilleBar for each segment of the first offset edge that finds a counterpart
        ''' on the second edge, so the list can be shorter than the segment list; unmatched segments
        ''' are dropped without error. When GetCompSegments returns Nothing, the result is an empty
        ''' list and ISSurround is left as passed. Head, side and sill each take their own offset
        ''' and width, so the band can differ in size on each side.
        ''' </summary>
        Public Shared Function DrawSurround(ByVal oSegList As SegmentList,
                                            ByVal Shape As WindowTypes,
                                            ByVal SurroundSillOffset As Single,
                                            ByVal SurroundSideOffset As Single,
                                            ByVal SurroundHeadOffset As Single,
                                            ByVal SurroundSillWidth As Single,
                                            ByVal SurroundSideWidth As Single,
                                            ByVal SurroundHeadWidth As Single,
                                            Optional ByRef ISSurround As SegmentList = Nothing) _
                                            As GrilleBarList

            Dim oIndex As Integer
            Dim oGrilleBars As New GrilleBarList
            Dim oSegArr(oSegList.Count - 1) As CompSegment
            Dim dblSurroundEndAngle As Double
            Dim dblSurroundStartAngle As Double
            Dim dblSurroundSweepAngle As Double
            Dim intSurroundIndex As Integer
            Dim oGrilleBar As GrilleBar
            Dim intArcIndex As Integer
            Dim oNewISSurround As SegmentList
            Dim oSurroundArray As CompSegment()
            Dim oISSourceArr As CompSegment()
            Dim oISRadSeg As RadiusSegment
            Dim dblSourceISRadSegStartAngle As Double
            Dim dblSourceISRadSegEndAngle As Double
            Dim dblSourceISRadSegSweepAngle As Double


            ' Facing is fixed as Exterior, so shapes whose orientation pattern depends on facing
            ' (three-segment rectangles, eyebrows, right and obtuse triangles, quarter ellipses)
            ' always get the exterior pattern here.
            oSegArr = GetCompSegments(oSegList, Shape, FacingTypes.Exterior)
            Dim oCompSettings As CompSettings

            'Validate array values
            If Not oSegArr Is Nothing Then

                'Constants specific to Surround
                oCompSettings.HeadO = -SurroundHeadOffset
                ' This first pass hands CalcCompLengths the negated offsets; the second pass uses
                ' width minus offset. Example: head offset 0.5 and head width 2 give HeadO -0.5
                ' here and 1.5 later, two settings 2 apart, which is the head width.
                oCompSettings.SideO = -SurroundSideOffset
                oCompSettings.SillO = -SurroundSillOffset

                'Calculate the perimeter of the Surround at the inside of the Surround
                Dim oTempSegument() As CompSegment = CalcCompLengths(oSegArr, oCompSettings)


                ' Builds oSurroundArray as a field-by-field copy of the first result, growing it
                ' by one element per pass with ReDim Preserve; Seg is not among the copied fields,
                ' so the code below reads only the fields listed here.
                For oIndex = 0 To UBound(oTempSegument)

                    'Have to re-dim and add a new element from the ISSurroundArray to loop thru
                    ReDim Preserve oSurroundArray(oIndex)
                    ' New points are created and then filled coordinate by coordinate, rather than
                    ' being assigned from the points of oTempSegument.
                    oSurroundArray(oIndex).EndPoint = New Point()
                    oSurroundArray(oIndex).StartPoint = New Point()
                    oSurroundArray(oIndex).JoineryEndAngle = oTempSegument(oIndex).JoineryEndAngle
                    oSurroundArray(oIndex).EndPoint.X = oTempSegument(oIndex).EndPoint.X
                    oSurroundArray(oIndex).EndPoint.Y = oTempSegument(oIndex).EndPoint.Y
                    oSurroundArray(oIndex).ISRadius = oTempSegument(oIndex).ISRadius
                    oSurroundArray(oIndex).Orientation = oTempSegument(oIndex).Orientation
                    oSurroundArray(oIndex).OSRadius = oTempSegument(oIndex).OSRadius
                    oSurroundArray(oIndex).JoineryStartAngle = oTempSegument(oIndex).JoineryStartAngle
                    oSurroundArray(oIndex).StartPoint.X = oTempSegument(oIndex).StartPoint.X
                    oSurroundArray(oIndex).StartPoint.Y = oTempSegument(oIndex).StartPoint.Y
                    oSurroundArray(oIndex).RadiusEndAngle = oTempSegument(oIndex).RadiusEndAngle
                    oSurroundArray(oIndex).RadiusStartAngle = oTempSegument(oIndex).RadiusStartAngle
                    oSurroundArray(oIndex).RadiusSweepAngle = oTempSegument(oIndex).RadiusSweepAngle
                    oSurroundArray(oIndex).LineSeg = oTempSegument(oIndex).LineSeg
                    oSurroundArray(oIndex).RadSeg = oTempSegument(oIndex).RadSeg

                Next


                'Constants to calculate inside of surround material
                oCompSettings.HeadO = SurroundHeadWidth - SurroundHeadOffset
                ' Second pass: width minus offset gives the far edge of the band. A negative width
                ' makes each setting smaller than the first pass's value, and the ISSurround block
                ' below picks its source by the sign of the side width.
                oCompSettings.SideO = SurroundSideWidth - SurroundSideOffset
                oCompSettings.SillO = SurroundSillWidth - SurroundSillOffset

                'Calculate the perimeter of the Surround at the inside of the surround
                Dim oSurroundISArr() As CompSegment = CalcCompLengths(oSegArr, oCompSettings)


                'Loop thru both inside and outside components and draw grille bars
                For oIndex = 0 To UBound(oSurroundArray)

                    'Create a new grille bar
                    oGrilleBar = New GrilleBar

                    'Set the intial index to -1 to denote a match is not found. 
                    intArcIndex = -1

                    'Find any corresponding surround components using both a distance and rad/ang comparisons
                    If oSurroundArray(oIndex).OSRadius > 0 Then
                        'For an arc a matching location is found simply by looking at if the arc centers match. All arcs must have different center locations.
                        For intSurroundIndex = 0 To UBound(oSurroundISArr)
                            ' Only arcs (OSRadius above zero) on the second edge are candidates.
                            ' The first one whose center lies within SixtyFourthLine of this arc's
                            ' center on both X and Y wins, so search order decides the pick when
                            ' several centers fall inside the tolerance.
                            If oSurroundISArr(intSurroundIndex).OSRadius > 0 Then
                                If Math.Abs(oSurroundArray(oIndex).RadSeg.CenterX - oSurroundISArr(intSurroundIndex).RadSeg.CenterX) <= SixtyFourthLine AndAlso
                                    Math.Abs(oSurroundArray(oIndex).RadSeg.CenterY - oSurroundISArr(intSurroundIndex).RadSeg.CenterY) <= SixtyFourthLine Then

                                    intArcIndex = intSurroundIndex
                                    Exit For
                                End If
                            End If
                        Next intSurroundIndex

                    Else
                        'For a line a matching location is found by looking at both the midpoint locations (the Line Seg) and the angles of the lines.

                        Dim dblISLineAngle As Double
                        Dim dblOSLineAngle As Double

                        ' Lines are paired by direction only: the angle GetAngle gives for this
                        ' element's LineSeg is compared against each line on the second edge,
                        ' within FiveThirtySecondsAngle. Positions are not compared, so of two
                        ' parallel sides the earlier one in the array is taken.
                        dblISLineAngle = DrawingHelpers.GetAngle(oSurroundArray(oIndex).LineSeg)

                        For intSurroundIndex = 0 To UBound(oSurroundISArr)
                            ' An OSRadius of zero or less marks a line element.
                            If oSurroundISArr(intSurroundIndex).OSRadius <= 0 Then
                                dblOSLineAngle = DrawingHelpers.GetAngle(oSurroundISArr(intSurroundIndex).LineSeg)
                                If Math.Abs(dblISLineAngle - dblOSLineAngle) <= FiveThirtySecondsAngle Then
                                    intArcIndex = intSurroundIndex
                                    Exit For
                                End If
                            End If
                        Next intSurroundIndex

                    End If

                    'If a matching location is found then
                    If intArcIndex >= 0 And intArcIndex <= UBound(oSurroundISArr) Then

                        'If both are radius segments create a grille bar entry
                        'If both are line segements create a grille bar entry
                        'If one is a radius and the other is a line then all it does is create the entry for the line since the radius should be accounted for with another radius that matches to it in the case of radii
                        'Note:  We can have non-concentric radii so there muse be an ok for the new WG Coding Tool to draw these if we just do this, if not then we still need to deal with that.

                        If Not (oSurroundArray(oIndex).RadSeg Is Nothing) And Not (oSurroundISArr(intArcIndex).RadSeg Is Nothing) Then
                            'If an Arc then set the grille bar properties to draw the grille bar across it instead of a straight line
                            oSurroundISArr(intArcIndex).RadSeg.Radius = oSurroundISArr(intArcIndex).OSRadius
                            ' Each RadSeg's Radius is overwritten with its own element's OSRadius
                            ' before anything is read; the bar's Radius below then takes the
                            ' second edge's value.
                            oSurroundArray(oIndex).RadSeg.Radius = oSurroundArray(oIndex).OSRadius

                            ' The matched second-edge arc's angles feed both the bar's rad fields
                            ' and the full-circle test.
                            dblSurroundEndAngle = oSurroundISArr(intArcIndex).RadiusEndAngle
                            dblSurroundStartAngle = oSurroundISArr(intArcIndex).RadiusStartAngle
                            dblSurroundSweepAngle = oSurroundISArr(intArcIndex).RadiusSweepAngle

                            ' The bar's center comes from the second edge's arc; when the two
                            ' edges pair up, the first edge's center lies within SixtyFourthLine
                            ' of it.
                            oGrilleBar.CenterX = oSurroundISArr(intArcIndex).RadSeg.CenterX
                            oGrilleBar.CenterY = oSurroundISArr(intArcIndex).RadSeg.CenterY
                            ' EndRad receives the start angle and StartRad receives the end angle.
                            oGrilleBar.EndRad = CSng(dblSurroundStartAngle)
                            oGrilleBar.Radius = oSurroundISArr(intArcIndex).RadSeg.Radius
                            oGrilleBar.StartRad = CSng(dblSurroundEndAngle)

                            'Set the draw start and end points 
                            oGrilleBar.DrawEndX = oSurroundArray(oIndex).EndPoint.X
                            ' The draw points come from the first edge's own start and end points.
                            oGrilleBar.DrawEndY = oSurroundArray(oIndex).EndPoint.Y
                            oGrilleBar.DrawStartX = oSurroundArray(oIndex).StartPoint.X
                            oGrilleBar.DrawStartY = oSurroundArray(oIndex).StartPoint.Y

                            'For Circular top arched add the following code to draw the bars as complete circles
                            If Math.Abs(dblSurroundStartAngle) < 0.017453292519943295 AndAlso
                                Math.Abs(dblSurroundSweepAngle - (2 * Math.PI)) < 0.017453292519943295 Then
                                ' Full-circle case: the start angle is within π/180 of 0 and the
                                ' sweep is within π/180 of 2π. Two separate circles are added
                                ' instead of a closed outline: the second edge's at its OSRadius
                                ' and the first edge's at its ISRadius, each spanning 0 to
                                ' 6.28144.
                                oGrilleBar.GrilleBarSegments.Add(New RadiusSegment(oSurroundISArr(intArcIndex).OSRadius,
                                                                                   oSurroundISArr(intArcIndex).RadSeg.CenterX,
                                                                                   oSurroundISArr(intArcIndex).RadSeg.CenterY,
                                                                                   0, 6.28144F)) 'This fist value has to be slightly smaller than circular
                                oGrilleBar.GrilleBarSegments.Add(New RadiusSegment(oSurroundArray(oIndex).ISRadius,
                                                                                   oSurroundArray(oIndex).RadSeg.CenterX,
                                                                                   oSurroundArray(oIndex).RadSeg.CenterY,
                                                                                   0, 6.28144F)) 'This is smaller than circular so it draws
                            End If

                            ' The bar was created fresh in this pass, so a count of zero means the
                            ' full-circle branch did not run. This path builds one closed loop
                            ' instead: the second-edge arc forward, a line across the band at the
                            ' end, the first-edge arc run backward, and a line back across at the
                            ' start.
                            If oGrilleBar.GrilleBarSegments.Count = 0 Then
                                oGrilleBar.GrilleBarSegments.Add(New RadiusSegment(oSurroundISArr(intArcIndex).OSRadius,
                                                                                   oSurroundISArr(intArcIndex).RadSeg.CenterX,
                                                                                   oSurroundISArr(intArcIndex).RadSeg.CenterY,
                                                                                   CSng(dblSurroundStartAngle),
                                                                                   CSng(dblSurroundSweepAngle)))
                                ' Crosses the band from the second edge's end point to the first
                                ' edge's end point, joining the two arcs.
                                oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundISArr(intArcIndex).EndPoint.X,
                                                                                 oSurroundISArr(intArcIndex).EndPoint.Y,
                                                                                 oSurroundArray(oIndex).EndPoint.X,
                                                                                 oSurroundArray(oIndex).EndPoint.Y))
                                ' The angle variables are reloaded from the first-edge element, so
                                ' the next arc uses that edge's own angles rather than the matched
                                ' arc's.
                                dblSurroundEndAngle = oSurroundArray(oIndex).RadiusEndAngle
                                dblSurroundStartAngle = oSurroundArray(oIndex).RadiusStartAngle
                                dblSurroundSweepAngle = oSurroundArray(oIndex).RadiusSweepAngle
                                ' Starts at the first edge's end angle with the sweep negated, so
                                ' this arc runs from its end back toward its start and the loop
                                ' keeps a single direction of travel.
                                oGrilleBar.GrilleBarSegments.Add(New RadiusSegment(oSurroundArray(oIndex).ISRadius,
                                                                                   oSurroundArray(oIndex).RadSeg.CenterX,
                                                                                   oSurroundArray(oIndex).RadSeg.CenterY,
                                                                                   CSng(dblSurroundEndAngle),
                                                                                   CSng(-dblSurroundSweepAngle))) ' Tracker 4045, Had to add a negative sign for the sweep angle.
                                ' Closes the loop from the first edge's start point back to the
                                ' second edge's start point, where the first arc began.
                                oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundArray(oIndex).StartPoint.X,
                                                                                 oSurroundArray(oIndex).StartPoint.Y,
                                                                                 oSurroundISArr(intArcIndex).StartPoint.X,
                                                                                 oSurroundISArr(intArcIndex).StartPoint.Y))
                            End If

                        ElseIf Not (oSurroundArray(oIndex).LineSeg Is Nothing) And Not (oSurroundISArr(intArcIndex).LineSeg Is Nothing) Then
                            'set the Draw start and end points
                            oGrilleBar.DrawStartX = oSurroundArray(oIndex).LineSeg.StartX
                            ' For lines, the draw points come from the first edge's LineSeg, while
                            ' the four sides below use the StartPoint and EndPoint fields.
                            oGrilleBar.DrawStartY = oSurroundArray(oIndex).LineSeg.StartY
                            oGrilleBar.DrawEndX = oSurroundArray(oIndex).LineSeg.EndX
                            oGrilleBar.DrawEndY = oSurroundArray(oIndex).LineSeg.EndY
                            ' Four lines trace a closed quadrilateral: the second edge from start
                            ' to end, across to the first edge's end, the first edge from end to
                            ' start, then back across to the second edge's start. Example: a
                            ' second edge (0,0)-(10,0) and a first edge (0,2)-(10,2) give (0,0) to
                            ' (10,0) to (10,2) to (0,2) and back to (0,0).
                            oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundISArr(intArcIndex).StartPoint.X, oSurroundISArr(intArcIndex).StartPoint.Y,
                                                                          oSurroundISArr(intArcIndex).EndPoint.X, oSurroundISArr(intArcIndex).EndPoint.Y))
                            oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundISArr(intArcIndex).EndPoint.X, oSurroundISArr(intArcIndex).EndPoint.Y,
                                                                           oSurroundArray(oIndex).EndPoint.X, oSurroundArray(oIndex).EndPoint.Y))
                            oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundArray(oIndex).EndPoint.X, oSurroundArray(oIndex).EndPoint.Y,
                                                                          oSurroundArray(oIndex).StartPoint.X, oSurroundArray(oIndex).StartPoint.Y))
                            oGrilleBar.GrilleBarSegments.Add(New LineSegment(oSurroundArray(oIndex).StartPoint.X, oSurroundArray(oIndex).StartPoint.Y,
                                                                          oSurroundISArr(intArcIndex).StartPoint.X, oSurroundISArr(intArcIndex).StartPoint.Y))
                        End If


                        ' Every matched pair is typed Circular, whether it holds arcs, lines or,
                        ' when neither branch above applied, no segments at all.
                        oGrilleBar.GrilleBarType = GrilleBarTypes.Circular
                        ' Bars are added in the order of the first edge's elements, so the list
                        ' follows the opening's segment order with unmatched ones skipped.
                        oGrilleBars.Add(oGrilleBar)

                    End If
                Next

                'Code added the calculate the ancillary Inside surround segment list
                'if the octirs recieves an OutSideSurround 
                If Not ISSurround Is Nothing Then
                    ' The list is built only when the caller passes a non-Nothing list, and the
                    ' caller's list is replaced rather than appended to.
                    oNewISSurround = New SegmentList
                    ' A negative side width selects the width-minus-offset edge; zero or positive
                    ' selects the negated-offset edge. Only the side width is tested, whatever the
                    ' signs of the head and sill widths.
                    If SurroundSideWidth < 0 Then
                        oISSourceArr = oSurroundISArr
                    Else
                        oISSourceArr = oSurroundArray
                    End If


                    ' Each element of the chosen edge becomes one segment, in the same order: arcs
                    ' as a RadiusSegment at OSRadius, everything else as a LineSegment from
                    ' StartPoint to EndPoint.
                    For intSurroundIndex = 0 To UBound(oISSourceArr)
                        'loop thru all elements
                        'if the element is an Arc then 
                        If oISSourceArr(intSurroundIndex).OSRadius > 0 Then
                            ' Arcs are rebuilt with a start angle of end minus sweep. Example: end
                            ' angle 3 and sweep 1 give start 2 with sweep 1.
                            dblSourceISRadSegEndAngle = oISSourceArr(intSurroundIndex).RadiusEndAngle
                            dblSourceISRadSegStartAngle = oISSourceArr(intSurroundIndex).RadiusStartAngle
                            dblSourceISRadSegSweepAngle = oISSourceArr(intSurroundIndex).RadiusSweepAngle
                            oISRadSeg = New RadiusSegment(oISSourceArr(intSurroundIndex).OSRadius,
                                                          oISSourceArr(intSurroundIndex).RadSeg.CenterX,
                                                          oISSourceArr(intSurroundIndex).RadSeg.CenterY,
                                                          CSng(dblSourceISRadSegEndAngle - dblSourceISRadSegSweepAngle),
                                                          CSng(dblSourceISRadSegSweepAngle))

                            ' When the rebuilt arc's StartAngle is within π/180 of -2π and its
                            ' EndAngle is within π/180 of 2π, it is reset to run from 0 to
                            ' 6.28144, the same just-under-2π span used for the full circles
                            ' above.
                            If Math.Abs(-oISRadSeg.StartAngle - (2 * Math.PI)) < 0.017453292519943295 AndAlso
                                Math.Abs(oISRadSeg.EndAngle - (2 * Math.PI)) < 0.017453292519943295 Then
                                oISRadSeg.StartAngle = CSng(0)
                                oISRadSeg.EndAngle = 6.28144F
                            End If

                            oNewISSurround.Add(oISRadSeg)

                        Else
                            'if the element is nota an Arc then just add the datamember
                            oNewISSurround.Add(New LineSegment(oISSourceArr(intSurroundIndex).StartPoint.X,
                                                               oISSourceArr(intSurroundIndex).StartPoint.Y,
                                                               oISSourceArr(intSurroundIndex).EndPoint.X,
                                                               oISSourceArr(intSurroundIndex).EndPoint.Y))

                        End If

                    Next intSurroundIndex

                    ' Assigning to the ByRef parameter hands the new list back to the caller.
                    ISSurround = oNewISSurround

                End If

            End If

            ' The list is empty when GetCompSegments returned Nothing or when no pair matched.
            Return oGrilleBars

        End Function

#End Region


#Region " Component Settings Calculations "

        ''' <summary>
        ''' Fills CompSegment array with CompSegments based on shape and orientation
        ''' </summary>
        ''' <param name="oSegList"></param>
        ''' <param name="SegShape"></param>
        ''' <param name="ShapeFacing"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCompSegments(ByVal oSegList As SegmentList,
                                               ByVal SegShape As WindowTypes,
                                               ByVal ShapeFacing As FacingTypes) As CompSegment()

            Dim i As Integer
            Dim seg As ISegment
            ' The array has exactly one element per segment. An empty list gives a zero-length
            ' array whose UBound is -1, which matches no orientation pattern below.
            Dim oSegArr(oSegList.Count - 1) As CompSegment

            i = 0
            ' Segments are wrapped in the order the list yields them, so orientation is assigned
            ' purely by position, starting with the first segment at index 0.
            For Each seg In oSegList 'for Each segment in seglist
                oSegArr(i).Seg = seg ' set the compsegment seg
                i += 1
            Next
            'SET PROPER ORIENTATIONS BY SHAPE. 
            'DOORHEAD IS INSIDE, OPPOSITE ARE SILL AND JAMBS, THEN CCW AROUND ALL DOOR SHAPES
            Select Case SegShape
                ' Each shape case assigns orientations only for the segment counts it lists; any
                ' other count leaves every Orientation at its default. UBound is count minus one,
                ' so Case 3 means four segments. Example: a rectangle with four segments becomes
                ' Jamb, Turnout, Sill, Headjoin.
                Case WindowTypes.Rectangle, WindowTypes.Pie, WindowTypes.Palladian, WindowTypes.Trapezoid, _
                WindowTypes.Triangle, WindowTypes.Octagon, WindowTypes.Square, WindowTypes.Parallelogram
                    Select Case UBound(oSegArr)
                        Case 3
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Sill
                            oSegArr(3).Orientation = Orientation.Headjoin
                        Case 2
                            ' With three segments, facing decides the pattern: Interior gives
                            ' Turnout, Sill, Headjoin, and any other facing gives Jamb, Turnout,
                            ' Headjoin.
                            If ShapeFacing = FacingTypes.Interior Then
                                oSegArr(0).Orientation = Orientation.Turnout
                                oSegArr(1).Orientation = Orientation.Sill
                                oSegArr(2).Orientation = Orientation.Headjoin
                            Else
                                oSegArr(0).Orientation = Orientation.Jamb
                                oSegArr(1).Orientation = Orientation.Turnout
                                oSegArr(2).Orientation = Orientation.Headjoin
                            End If
                        Case 1
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Hexagon
                    Select Case UBound(oSegArr)
                        Case 4
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Sill
                            oSegArr(4).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                ' Six segments (UBound 5) get the same Jamb, three Turnouts, Sill, Headjoin
                ' pattern as the Pentagon case.
                Case WindowTypes.Geodesic  'IO.118616, errantly set 7 segments
                    Select Case UBound(oSegArr)
                        Case 5
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Turnout
                            oSegArr(4).Orientation = Orientation.Sill
                            oSegArr(5).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.CircleTopped
                    Select Case UBound(oSegArr)
                        Case 3
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Pentagon
                    Select Case UBound(oSegArr)
                        Case 5
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Turnout
                            oSegArr(4).Orientation = Orientation.Sill
                            oSegArr(5).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.HalfCircle
                    Select Case UBound(oSegArr)
                        Case 1
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Headjoin
                        Case 3
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Sill
                            oSegArr(3).Orientation = Orientation.Headjoin
                        ' Three segments (UBound 2) is listed but sets nothing, so a three-segment
                        ' half circle keeps default orientations, the same result as an unlisted
                        ' count.
                        Case 2
                        Case Else
                    End Select
                ' These shapes put Turnout on every segment whatever the count; this is the one
                ' case that does not test the count.
                Case WindowTypes.Circle, WindowTypes.Oval, WindowTypes.Ellipse, WindowTypes.Gothic, WindowTypes.Lancet
                    For i = 0 To UBound(oSegArr)
                        oSegArr(i).Orientation = Orientation.Turnout
                    Next
                Case WindowTypes.HalfOctagon
                    Select Case UBound(oSegArr)
                        Case 2
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.OctagonDevelSill
                    Select Case UBound(oSegArr)
                        Case 4
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Sill
                            oSegArr(4).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.QuarterCircle
                    Select Case UBound(oSegArr)
                        Case 1
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Headjoin
                        Case 3
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Sill
                            oSegArr(3).Orientation = Orientation.Headjoin
                        Case 2
                        Case Else
                    End Select
                Case WindowTypes.QuarterOctagon
                    Select Case UBound(oSegArr)
                        Case 2
                            oSegArr(0).Orientation = Orientation.Turnout
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Cathedral
                    Select Case UBound(oSegArr)
                        Case 4
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Sill
                            oSegArr(4).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Eyebrow
                    Select Case UBound(oSegArr)
                        Case 3
                            ' With four segments, facing picks the first three orientations, and
                            ' the fourth is Headjoin either way.
                            If ShapeFacing = FacingTypes.Interior Then
                                oSegArr(0).Orientation = Orientation.Turnout
                                oSegArr(1).Orientation = Orientation.Turnout
                                oSegArr(2).Orientation = Orientation.Sill
                            Else
                                oSegArr(0).Orientation = Orientation.Jamb
                                oSegArr(1).Orientation = Orientation.Turnout
                                oSegArr(2).Orientation = Orientation.Turnout
                            End If
                            oSegArr(3).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Chapel
                    Select Case UBound(oSegArr)
                        Case 4
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Turnout
                            oSegArr(3).Orientation = Orientation.Sill
                            oSegArr(4).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                ' With three segments, Interior gives Turnout then Sill and any other facing gives
                ' Jamb then Turnout; the third is Headjoin in both cases.
                Case WindowTypes.RightTriangle, WindowTypes.ObtuseTriangle
                    Select Case UBound(oSegArr)
                        Case 2
                            If ShapeFacing = FacingTypes.Interior Then
                                oSegArr(0).Orientation = Orientation.Turnout
                                oSegArr(1).Orientation = Orientation.Sill
                            Else
                                oSegArr(0).Orientation = Orientation.Jamb
                                oSegArr(1).Orientation = Orientation.Turnout
                            End If
                            oSegArr(2).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.Arch
                    Select Case UBound(oSegArr)
                        Case 3
                            oSegArr(0).Orientation = Orientation.Jamb
                            oSegArr(1).Orientation = Orientation.Turnout
                            oSegArr(2).Orientation = Orientation.Sill
                            oSegArr(3).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                Case WindowTypes.QuarterEllipse
                    Select Case UBound(oSegArr)
                        Case 2
                            If ShapeFacing = FacingTypes.Interior Then
                                oSegArr(0).Orientation = Orientation.Turnout
                                oSegArr(1).Orientation = Orientation.Sill
                            Else
                                oSegArr(0).Orientation = Orientation.Jamb
                                oSegArr(1).Orientation = Orientation.Turnout
                            End If
                            oSegArr(2).Orientation = Orientation.Headjoin
                        Case Else
                    End Select
                ' Shapes not listed leave all orientations at default, and only Seg is filled.
                Case Else
            End Select
            Return oSegArr
        End Function

#End Region

#Region "Outer Frame Methods"
        ''' <summary>
        ''' Overload that drops the end coordinates; the two locals exist only to receive the ByRef
        ''' end values from the full search.
        ''' </summary>
        Public Shared Sub GetOAValues(ByVal SegList As SegmentList,
                                      ByRef sngStartX As Single,
                                      ByRef sngStartY As Single,
                                      ByRef sngWidth As Single, ByRef sngHeight As Single)

            Dim sngTestEndX As Single = Nothing
            Dim sngTestEndY As Single = Nothing

            GetOAValues(SegList, sngStartX, sngStartY, sngTestEndX, sngTestEndY, sngWidth, sngHeight)

        End Sub

        ''' <summary>
        ''' Computes the bounding box of a segment list. Lines contribute their two end points; arcs
        ''' contribute the StartPoint and EndPoint of the RadiusBox that GetArcWidthHeight returns
        ''' for them.
        ''' </summary>
        Public Shared Sub GetOAValues(ByVal SegList As SegmentList,
                                      ByRef sngStartX As Single, ByRef sngStartY As Single,
                                      ByRef sngEndX As Single, ByRef sngEndY As Single,
                                      ByRef sngWidth As Single, ByRef sngHeight As Single)

            'Initialize start/end values
            sngStartX = 0
            ' All four outputs start at zero, and that all-zero state doubles as the marker tested
            ' in the loop for "nothing seeded yet".
            sngStartY = 0
            sngEndX = 0
            sngEndY = 0


            'initialize storage variables
            Dim sngTempStartX As Single
            Dim sngTempStartY As Single
            Dim sngEndSegX As Single
            Dim sngEndSegY As Single

            Dim oSeg As ISegment 'storage variable for looping thru segments
            Dim oLineSeg As LineSegment
            Dim oRadSeg As RadiusSegment
            Dim oRadiusBox As RadiusBox

            'loop thru all segments in the geometry
            For Each oSeg In SegList

                ' Anything that is not a Line is cast to RadiusSegment, so a segment of another
                ' class would make DirectCast throw InvalidCastException.
                If oSeg.SegmentType = SegmentTypes.Line Then

                    oLineSeg = DirectCast(oSeg, LineSegment)

                    sngTempStartX = oLineSeg.StartX
                    sngTempStartY = oLineSeg.StartY
                    sngEndSegX = oLineSeg.EndX
                    sngEndSegY = oLineSeg.EndY

                Else

                    oRadSeg = DirectCast(oSeg, RadiusSegment)

                    'Calculate the OA values for the current segment
                    oRadiusBox = GetArcWidthHeight(oRadSeg.CenterX, oRadSeg.CenterY, oRadSeg.Radius,
                                                   oRadSeg.StartAngle, oRadSeg.EndAngle)


                    ' The box points stand in for the segment's start and end, so the same min and
                    ' max updates below serve both segment types.
                    sngTempStartX = oRadiusBox.StartPoint.X
                    sngTempStartY = oRadiusBox.StartPoint.Y
                    sngEndSegX = oRadiusBox.EndPoint.X
                    sngEndSegY = oRadiusBox.EndPoint.Y

                End If

                'Save the first segment location as a temporary beginning value
                If sngStartX = 0 And sngStartY = 0 And sngEndX = 0 And sngEndY = 0 Then
                    ' Seeding from the first segment stops the zero start values from acting as a
                    ' false minimum or maximum. Example: for a square from (1,1) to (3,3), the
                    ' first side (1,1)-(3,1) seeds StartX and StartY at 1, and later sides raise
                    ' EndY to 3, giving width 2 and height 2. If the seeded values are still all
                    ' zero, the next segment seeds again.
                    sngStartX = sngTempStartX
                    sngStartY = sngTempStartY
                    sngEndX = sngEndSegX
                    sngEndY = sngEndSegY
                End If


                'NEED TO SQUARE THE OA VALUE LIKE WE DID IN VSAFE SINCE WE HAVE CHANGED THE OA FROM BEING CENTER LINE TO Z-LINE
                'Look for the overall Start and End values
                If sngStartX > sngTempStartX Then
                    ' Each extent is compared against both points of the current segment: StartX
                    ' and StartY keep the smallest values, and EndX and EndY keep the largest.
                    sngStartX = sngTempStartX
                End If

                If sngStartX > sngEndSegX Then
                    sngStartX = sngEndSegX
                End If


                If sngEndY < sngTempStartY Then
                    sngEndY = sngTempStartY
                End If

                If sngEndY < sngEndSegY Then
                    sngEndY = sngEndSegY
                End If


                If sngEndX < sngTempStartX Then
                    sngEndX = sngTempStartX
                End If

                If sngEndX < sngEndSegX Then
                    sngEndX = sngEndSegX
                End If


                If sngStartY > sngTempStartY Then
                    sngStartY = sngTempStartY
                End If

                If sngStartY > sngEndSegY Then
                    sngStartY = sngEndSegY
                End If

            Next

            ' Width and height are plain differences of the extents; an empty list leaves all six
            ' outputs at zero.
            sngWidth = sngEndX - sngStartX
            sngHeight = sngEndY - sngStartY

        End Sub


        ''' <summary>
        ''' Bounding box over CompSegment entries, skipping any whose Seg is Nothing. Unlike
        ''' GetOAValues, arcs contribute only the points from GetStartPoint and GetEndPoint.
        ''' </summary>
        Public Shared Function GetOAMeasurements(ByVal SourceCompSegs As CompSegment()) As GeneralMeasurements
            'Initialize storage variables
            Dim oMeas As New GeneralMeasurements
            Dim oRadSeg As RadiusSegment
            Dim oLineSeg As LineSegment
            Dim oCompSeg As CompSegment

            'Set start/End values to max so that no segment will beat
            oMeas.StartX = Single.MaxValue
            ' The first real point replaces all four sentinels. If no entry has a Seg, they
            ' survive, and Width and Height come out as MinValue minus MaxValue.
            oMeas.StartY = Single.MaxValue
            oMeas.EndX = Single.MinValue
            oMeas.EndY = Single.MinValue

            'Loop thru all segments in the geometry
            For Each oCompSeg In SourceCompSegs
                If Not IsNothing(oCompSeg.Seg) Then
                    ' Segment types other than Line and Radius fall through the Select and are
                    ' ignored.
                    Select Case oCompSeg.Seg.SegmentType
                        Case SegmentTypes.Line
                            oLineSeg = DirectCast(oCompSeg.Seg, LineSegment)
                            If oLineSeg.StartX < oMeas.StartX Then oMeas.StartX = oLineSeg.StartX
                            If oLineSeg.EndX < oMeas.StartX Then oMeas.StartX = oLineSeg.EndX
                            If oLineSeg.StartY < oMeas.StartY Then oMeas.StartY = oLineSeg.StartY
                            If oLineSeg.EndY < oMeas.StartY Then oMeas.StartY = oLineSeg.EndY
                            If oLineSeg.StartX > oMeas.EndX Then oMeas.EndX = oLineSeg.StartX
                            If oLineSeg.EndX > oMeas.EndX Then oMeas.EndX = oLineSeg.EndX
                            If oLineSeg.StartY > oMeas.EndY Then oMeas.EndY = oLineSeg.StartY
                            If oLineSeg.EndY > oMeas.EndY Then oMeas.EndY = oLineSeg.EndY
                        Case SegmentTypes.Radius
                            oRadSeg = DirectCast(oCompSeg.Seg, RadiusSegment)
                            If oRadSeg.GetStartPoint.X < oMeas.StartX Then oMeas.StartX = oRadSeg.GetStartPoint.X
                            If oRadSeg.GetEndPoint.X < oMeas.StartX Then oMeas.StartX = oRadSeg.GetEndPoint.X
                            If oRadSeg.GetStartPoint.Y < oMeas.StartY Then oMeas.StartY = oRadSeg.GetStartPoint.Y
                            If oRadSeg.GetEndPoint.Y < oMeas.StartY Then oMeas.StartY = oRadSeg.GetEndPoint.Y
                            If oRadSeg.GetStartPoint.X > oMeas.EndX Then oMeas.EndX = oRadSeg.GetStartPoint.X
                            If oRadSeg.GetEndPoint.X > oMeas.EndX Then oMeas.EndX = oRadSeg.GetEndPoint.X
                            If oRadSeg.GetStartPoint.Y > oMeas.EndY Then oMeas.EndY = oRadSeg.GetStartPoint.Y
                            If oRadSeg.GetEndPoint.Y > oMeas.EndY Then oMeas.EndY = oRadSeg.GetEndPoint.Y
                    End Select
                End If
            Next oCompSeg
            oMeas.Width = oMeas.EndX - oMeas.StartX
            oMeas.Height = oMeas.EndY - oMeas.StartY
            Return oMeas
        End Function

#End Region

#Region "Angle Helpers"
        ''' <summary>
        ''' Maps an angle above π to 2π minus that angle, so inputs in 0 to 2π land in 0 to π.
        ''' Example: 3π/2 becomes π/2; anything at or below π, negatives included, is returned
        ''' unchanged.
        ''' </summary>
        Private Shared Function FoldAngleToPi(ByVal angle As Double) As Double
            If angle > Math.PI Then
                Return (2 * Math.PI) - angle
            Else
                Return angle
            End If
        End Function

        ''' <summary>
        ''' Angular distance from 3π/2 (4.712...) for angles in 0 to 2π, measured whichever way
        ''' round is shorter. Example: 0 gives π/2, π gives π/2, π/4 gives 3π/4 and 7π/4 gives π/4.
        ''' </summary>
        Private Shared Function OffsetAngleFromBottom(ByVal angle As Double) As Double
            If angle < Math.PI / 2 Then
                Return angle + Math.PI / 2
            ElseIf angle > 4.71238898038469 Then
                Return angle - 4.71238898038469
            Else
                Return 4.71238898038469 - angle
            End If
        End Function

        ''' <summary>
        ''' Angular distance from π/2 for angles in 0 to 2π; above 3π/2, the 5π/2 (7.853...) form
        ''' wraps through 2π. Example: 7π/4 gives 3π/4, π gives π/2 and 0 gives π/2.
        ''' </summary>
        Private Shared Function OffsetAngleFromTop(ByVal angle As Double) As Double
            If angle <= Math.PI / 2 Then
                Return Math.PI / 2 - angle
            ElseIf angle >= 4.71238898038469 Then
                Return 7.853981633974483 - angle
            Else
                Return angle - Math.PI / 2
            End If
        End Function
#End Region

    End Class

    Partial Public Class MathHelpers

#Region "Rounding Methods"
        ' The angles the callers name MathHelpers.TwoPI and MathHelpers.HalfPI (as PkGeometry.Constants has them).
        Public Const TwoPI As Double = Math.PI * 2
        Public Const HalfPI As Double = Math.PI / 2

        ''' <summary>
        ''' Returns the value unchanged, except that a negative zero compares equal to 0 and so is
        ''' replaced by positive zero; every other input, NaN included, passes through.
        ''' </summary>
        Public Shared Function FixAproximationError(ByVal SourceValue As Double) As Double
            FixAproximationError = SourceValue
            If FixAproximationError = 0 Then FixAproximationError = 0

        End Function

        ''' <summary>
        ''' Shorthand that rounds negatives with UpFromZero, so rounding Up moves a negative value
        ''' away from zero.
        ''' </summary>
        Public Shared Function Round(ByVal SourceValue As Double,
                                     ByVal Tolerance As Double,
                                     ByVal RoundingDirection As ZALDETIA.CommonLibrary.GeneralMath.RoundDirection) As Double

            Return Round(SourceValue, Tolerance, RoundingDirection, NegativeNumberRoundingOptions.UpFromZero)

        End Function

        ''' <summary>
        ''' Snaps SourceValue to a multiple of Tolerance in the requested direction, then trims the
        ''' result with ValidateRounding. Example: 2.37 with tolerance 0.05 gives a factor of 47.4
        ''' and neighbours 2.35 and 2.40; Nearest picks 2.35, which is 0.02 away against 0.03.
        ''' </summary>
        Public Shared Function Round(ByVal SourceValue As Double,
                                     ByVal Tolerance As Double,
                                     ByVal RoundingDirection As ZALDETIA.CommonLibrary.GeneralMath.RoundDirection,
                                     ByVal NegativeValueRoundingOption As NegativeNumberRoundingOptions) As Double

            Dim dblUpperRoundedValue As Double
            Dim dblLowerRoundedValue As Double
            Dim dblRoundedValue As Double = SourceValue 'Initialize the return value to the source value

            'Get the factors for the difference between the source and actual closest values
            Dim dblRoundingFactor As Double = SourceValue / Tolerance

            'If the rounding factor is equal to the rounding factor Truncated down
            If Math.Abs(dblRoundingFactor - Math.Round(dblRoundingFactor)) < 0.0001F Then
                ' A factor within 0.0001 of a whole number counts as exact: it is snapped, and the
                ' result becomes that multiple. Example: 2.4 / 0.05 may land a hair off 48; here
                ' it becomes 48, and the result is 2.4 for Up, Down and Nearest alike.
                dblRoundingFactor = Math.Round(dblRoundingFactor)
                dblRoundedValue = (dblRoundingFactor * Tolerance)
            End If


            ' After the snap, the factor is either whole, with the result already set, or at least
            ' 0.0001 from a whole number; only the second case reaches the directional rounding.
            If dblRoundingFactor Mod 1 <> 0 Then  'Is only rounds if the start value is between the tolerance

                'Find the whole values below and above the source value
                If dblRoundingFactor < 0 Then
                    ' For negatives the names follow the option, not the number line: under
                    ' UpFromZero, "upper" is the multiple farther from zero, and UpToZero swaps
                    ' the two; any other option leaves both at 0. Example: -2.37 with tolerance
                    ' 0.05 gives lower -2.35 and upper -2.40 under UpFromZero, so Up returns -2.40
                    ' and Down returns -2.35.
                    Select Case NegativeValueRoundingOption
                        Case NegativeNumberRoundingOptions.UpFromZero
                            dblLowerRoundedValue = Math.Truncate(dblRoundingFactor) * Tolerance
                            dblUpperRoundedValue = (Math.Truncate(dblRoundingFactor) - 1) * Tolerance
                        Case NegativeNumberRoundingOptions.UpToZero
                            dblUpperRoundedValue = Math.Truncate(dblRoundingFactor) * Tolerance
                            dblLowerRoundedValue = (Math.Truncate(dblRoundingFactor) - 1) * Tolerance
                    End Select
                Else
                    dblLowerRoundedValue = Math.Truncate(dblRoundingFactor) * Tolerance
                    dblUpperRoundedValue = (Math.Truncate(dblRoundingFactor) + 1) * Tolerance

                End If

                'Choose the rounded value based on the direction the user has specified.
                Select Case RoundingDirection
                    ' Nearest compares the distances to both neighbours, and an exact tie goes to
                    ' the upper one. A direction other than Nearest, Up or Down leaves the result
                    ' at SourceValue.
                    Case ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest
                        If Math.Abs(SourceValue - dblLowerRoundedValue) < Math.Abs(dblUpperRoundedValue - SourceValue) Then
                            dblRoundedValue = dblLowerRoundedValue
                        ElseIf Math.Abs(SourceValue - dblLowerRoundedValue) > Math.Abs(dblUpperRoundedValue - SourceValue) Then
                            dblRoundedValue = dblUpperRoundedValue
                        Else
                            'If the two values are the same then choose the upper value
                            dblRoundedValue = dblUpperRoundedValue
                        End If

                    Case ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Up
                        dblRoundedValue = dblUpperRoundedValue
                    Case ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Down
                        dblRoundedValue = dblLowerRoundedValue
                End Select

            End If

            ' 0.000010101 rounds to .00001 even though tolerance is set at 3.  Validate rounding and slice returned value.
            Return ValidateRounding(dblRoundedValue, Tolerance)

        End Function

        ''' <summary>
        ''' Validates that returned value does not have more trailing decimal places than tolerance setting allows
        ''' </summary>
        ''' <param name="Value">Value to validate</param>
        ''' <param name="Tolerance">Tolerance</param>
        ''' <returns>Validated value</returns>
        ''' <remarks>
        ''' Notes:
        ''' A. PK Utility IO 118977
        '''    1. Tolerance will be used to round the value prior to returning the value
        '''    
        ''' </remarks>
        Private Shared Function ValidateRounding(ByVal Value As Double, ByVal Tolerance As Double) As Double

            ' The scale is ten to the number of decimal places in Tolerance. The four common
            ' tolerances are matched directly; any other is counted from Tolerance.ToString.
            Dim dbl As Double = 1

            If Tolerance = 0.1 Then
                dbl = 10
            ElseIf Tolerance = 0.01 Then
                dbl = 100
            ElseIf Tolerance = 0.001 Then
                dbl = 1000
            ElseIf Tolerance = 0.0001 Then
                dbl = 10000
            Else

                Dim i As Integer = 0
                Dim s As String = Tolerance.ToString

                ' Scientific form: the negated exponent gives the base count, plus any digits
                ' after the separator in the mantissa. Example: "1.5E-06" gives 6 + 1 = 7, a scale
                ' of 10^7. A positive exponent such as "1E+20" gives a negative count and a
                ' fractional scale.
                If s.Contains("E") Then ' E-06
                    i = -1 * Integer.Parse(s.Substring(s.IndexOf("E") + 1))

                    ' concat only numbers after decimal 
                    Dim t As String = s.Substring(0, s.IndexOf("E"))        ' 1.5
                    If t.Contains(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) Then
                        i += (t.Length - t.IndexOf(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) - 1)
                    End If

                ElseIf s.Contains(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) Then
                    ' Plain form counts the characters after the current culture's decimal
                    ' separator, the same culture ToString uses. "0.05" gives 2 and a scale of
                    ' 100; a whole tolerance such as 1 or 5 has no separator, so i stays 0 and the
                    ' scale is 1.
                    i = s.Length - s.IndexOf(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) - 1
                End If

                dbl = 10 ^ i

            End If

            ' Rounding to six places before Floor clears binary noise, so 234.99999999 becomes 235
            ' rather than 234; Floor then drops any digits beyond the tolerance. Floor moves
            ' negatives downward: -235.5 becomes -236, so -2.355 at scale 100 returns -2.36.
            Return Math.Floor(Math.Round(Value * dbl, 6)) / dbl

        End Function

#End Region

    End Class

#End Region


End Class
