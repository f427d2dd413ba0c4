' Helpers for closed loops of component segments: linking each segment to its neighbours, finding
' whether the joint at each vertex opens to the outside of the shape, measuring the bounding box
' of an arc, and stamping joint type and cut-angle settings on the two ends that meet at a joint.
' Every loop over the array treats the last element as the predecessor of element 0, so the
' segments are handled as a ring. GetJointDirections offsets a clone of the segments to build one
' overall shape, then probes that shape once per vertex through GetJointDirection. GetSettings
' picks a joinery angle with GetJoineryAngle before passing it to the offset and cut-angle
' routines.
Option Explicit On
Option Strict On


Imports WeltaRia
 
Partial Public Class SharedLibrary
Inherits VSAPKLibrary

#Region "CalculateComponentLengths"
    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ''' <summary>
        ''' Links neighbours in the ring: each segment's start end-work point points to its
        ''' predecessor, and the predecessor's end end-work point points back. An empty array leaves
        ''' everything untouched, and a single segment ends up connected to itself at both ends.
        ''' </summary>
        Private Shared Sub PopulateEndWorkInfo(ByRef oSegs() As CompSegment)
            Dim lPrevIndex As Integer = 0
            For i As Integer = 0 To oSegs.Length() - 1
                If i = 0 Then
                    ' Element 0 wraps to the last element, which closes the loop so the first and
                    ' last segments also share a joint.
                    lPrevIndex = oSegs.Length() - 1
                Else
                    lPrevIndex = i - 1
                End If

                oSegs(i).EndWorkStartPoint.ConnectedSegment = oSegs(lPrevIndex)
                oSegs(lPrevIndex).EndWorkEndPoint.ConnectedSegment = oSegs(i)
            Next
        End Sub
        ''' <summary>
        ''' THIS FUNCTION WILL INVESTIGATE THE JOINT DIRECTION
        ''' IT WILL CHECK TO SEE IF THE JOINERY GOES TO THE INTERIOR OF THE SHAPE OR
        ''' TO THE EXTERIOR OF THE SHAPE AT THE VERTEXES
        ''' THIS HELPS US TO MAKE DECISIONS ABOUT THE JOINTS OPENING AT 
        ''' VERAMENTE DIFICILE!
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared Sub GetJointDirections(ByRef alSegs() As CompSegment)
            ' For each vertex, marks whether the joint opens to the exterior. Nothing is done when
            ' alSegs is Nothing or empty, or when the offset produces no segments.
            Dim alOffsetSegs() As CompSegment = Nothing
            'SO WE CAN ALSO COMPENSATE FOR THE OFFSET HERE!!!!!!!
            'AN OPTION IS TO OFFSET ALL OF THE SEGMENTS !!!! 
            Dim oSettings As CompSettings = Nothing
            Dim oOverallADP As GeneralShapeParametric = Nothing

            Dim jPrevIndex As Integer = 0
            Dim oCurrentSeg As CompSegment = Nothing
            Dim oPreviousSeg As CompSegment = Nothing

            If alSegs IsNot Nothing Then
                If alSegs.Length > 0 Then
                    ' OffsetSegments works on a clone, so it gets its own array. The joint flags
                    ' are still written through alSegs.
                    alOffsetSegs = CType(alSegs.Clone(), CompSegment())
                    OffsetSegments(alOffsetSegs, oSettings)
                    If alOffsetSegs IsNot Nothing Then
                        If alOffsetSegs.Length > 0 Then
                            'MAKE AN ADP 
                            oOverallADP = AAdvacnedDrawingParametric.GenerateFromSegmentList(alOffsetSegs)
                            ' Pairs each segment with the one before it, so each vertex is tested
                            ' once, at the start of segment j.
                            For j As Integer = 0 To alSegs.Length - 1
                                If j = 0 Then
                                    jPrevIndex = alSegs.Length - 1
                                Else
                                    jPrevIndex = j - 1
                                End If

                                oCurrentSeg = alSegs(j)  'CurrentSeg j
                                oPreviousSeg = alSegs(jPrevIndex)

                                GetJointDirection(oCurrentSeg, oPreviousSeg, oOverallADP)

                                ' Both arguments go to GetJointDirection ByRef, so whatever it
                                ' hands back is stored at the same indices again.
                                alSegs(j) = oCurrentSeg
                                alSegs(jPrevIndex) = oPreviousSeg

                            Next 'NEXT ITERATE THROUGH SEGMENTS LOOKING FOR THE JOINT DIRECTION
                        End If 'Check to see if there is an offset ary . length
                    End If 'Check to see if there is an offset arr created 
                End If 'Check to see if there is a CompSeg array . length
            End If 'check to see if there is a comp segment array

        End Sub
        ''' <summary>
        ''' Tests one vertex, the start of oCurrentSeg (which should also be the end of
        ''' oPreviousSeg). A small square is placed just inside the corner, toward the centroid of
        ''' the two segments' endpoints, and intersected with the overall shape. No overlap means
        ''' the corner points outward. In that case both sides of the joint are flagged obtuse and
        ''' open to the exterior. Otherwise nothing is changed, so earlier True values are not
        ''' cleared.
        ''' </summary>
        Private Shared Sub GetJointDirection(ByRef oCurrentSeg As CompSegment, _
                                             ByRef oPreviousSeg As CompSegment, _
                                             ByVal oOverallADP As GeneralShapeParametric)

            Dim lCentMass As PointD = Nothing
            Dim oOrigPoint As New PointD()
            Dim alPointsVarColl As New List(Of PointD)()
            Dim lOffsetVector As New VectorComponent()

            Dim lPointToCheck As PointD = Nothing

            Dim lVector As VectorComponent = Nothing

            Dim oJointADP As AAdvacnedDrawingParametric

            Dim oSmallADP As GeneralShapeParametric = Nothing

            Dim lTempScalar As Single = 0.0F

            Dim lLineComp As LineComponent = Nothing

            If oOverallADP IsNot Nothing Then
                ' The probe starts from the current segment's start point, which is the shared
                ' vertex.
                oOrigPoint = New PointD(oCurrentSeg.Seg.GetStartPoint())

                'MAKE A NEW VECTOR MAYBE MORE ACCURATE
                'Shape Vertices for Polygon
                alPointsVarColl.Clear()
                alPointsVarColl.Add(New PointD(oPreviousSeg.Seg.GetStartPoint()))
                alPointsVarColl.Add(New PointD(oPreviousSeg.Seg.GetEndPoint()))
                alPointsVarColl.Add(New PointD(oCurrentSeg.Seg.GetStartPoint()))
                alPointsVarColl.Add(New PointD(oCurrentSeg.Seg.GetEndPoint()))

                ' The centre of mass of the four endpoints lies on the side the two segments bend
                ' toward, which gives the direction for the probe.
                lCentMass = SharedLibrary.MathHelpers.CalculateCenterOfMass(alPointsVarColl.ToArray())

                lOffsetVector.GenerateFromStartPointEndPoint(oOrigPoint, lCentMass)

                ' Only a quarter of the way toward the centroid, which keeps the probe near the
                ' vertex and away from the far parts of the shape.
                lOffsetVector.Magnitude = lOffsetVector.Magnitude / 4

                lPointToCheck = lOffsetVector.GetDestinationPoint(oOrigPoint)

                'GET A NEW VECTOR IN DIRECTION OF LSCALAR
                lTempScalar = CType(lOffsetVector.Magnitude / 4, Single)
                'MAKE A TINY ADP
                oSmallADP = New GeneralShapeParametric()

                ' The square's half-side is a quarter of the shortened vector. Example: vertex
                ' (0,0) and centroid (8,0) give a vector of length 2, a probe point at (2,0) and a
                ' half-side of 0.5. The four edges below then trace the square from (1.5,-0.5) up,
                ' across, down and back, closing it.
                lLineComp = New LineComponent(New PointD(lPointToCheck.X - lTempScalar, lPointToCheck.Y - lTempScalar), _
                                                         New PointD(lPointToCheck.X - lTempScalar, lPointToCheck.Y + lTempScalar), _
                                                         False)
                oSmallADP.Components.Add(lLineComp)
                'COMPONENT 2
                lLineComp = New LineComponent(New PointD(lPointToCheck.X - lTempScalar, lPointToCheck.Y + lTempScalar), _
                                                         New PointD(lPointToCheck.X + lTempScalar, lPointToCheck.Y + lTempScalar), _
                                                         False)
                oSmallADP.Components.Add(lLineComp)
                'COMPONENT 3
                lLineComp = New LineComponent(New PointD(lPointToCheck.X + lTempScalar, lPointToCheck.Y + lTempScalar), _
                                 New PointD(lPointToCheck.X + lTempScalar, lPointToCheck.Y - lTempScalar), _
                                 False)
                oSmallADP.Components.Add(lLineComp)
                'COMPONENT 4
                lLineComp = New LineComponent(New PointD(lPointToCheck.X + lTempScalar, lPointToCheck.Y - lTempScalar), _
                                                         New PointD(lPointToCheck.X - lTempScalar, lPointToCheck.Y - lTempScalar), _
                                                         False)
                oSmallADP.Components.Add(lLineComp)


                If oSmallADP IsNot Nothing Then
                    'okay good for the Small ADP 
                    'NOW LETS CHECK OUT THE POINT AND SEE WHAT WE GET
                    oJointADP = oOverallADP.GetIntersectionObject(oSmallADP)

                    ' If the overall shape does not intersect the probe square, the square is
                    ' outside the shape. Each flag is set on the current segment's start and on
                    ' the previous segment's end, the two sides of the same joint.
                    If oJointADP Is Nothing Then
                        'Then it actually does go outside of the shape 
                        oCurrentSeg.StartCutAngleObtuse = True
                        oPreviousSeg.EndCutAngleObtuse = True
                        oCurrentSeg.EndWorkStartPoint.JointOpensToExterior = True
                        oPreviousSeg.EndWorkEndPoint.JointOpensToExterior = True

                        oCurrentSeg.EndWorkStartPoint.CutAngleObtuse = True
                        oPreviousSeg.EndWorkEndPoint.CutAngleObtuse = True

                    End If
                End If 'Check to see if there is a small adp
            End If 'Check to see if there is an overall adp
        End Sub

        ' The angular distance from an angle to the rightmost (cw), lowest (cx) and highest (cy) directions of a circle,
        ' as GetArcWidthHeight measures its arcs' extreme points.
        Private Shared Function cw(ByVal Angle As Double) As Double
            Return AngularDistance(Angle, 0)
        End Function
        Private Shared Function cx(ByVal Angle As Double) As Double
            Return AngularDistance(Angle, 3 * Math.PI / 2)
        End Function
        Private Shared Function cy(ByVal Angle As Double) As Double
            Return AngularDistance(Angle, Math.PI / 2)
        End Function
        Private Shared Function AngularDistance(ByVal Angle As Double, ByVal Direction As Double) As Double
            ' Gives the shortest angle between the two directions in radians, in the range 0 to
            ' pi. Example: Angle 6.109 (about 350 degrees) and Direction 0 give d = 6.109, and the
            ' result is 2*pi - 6.109 = 0.174 (about 10 degrees).
            Dim d As Double = Math.Abs(Angle - Direction) Mod (2 * Math.PI)
            Return Math.Min(d, 2 * Math.PI - d)
        End Function

        ''' <summary>
        ''' Returns the axis-aligned box of an arc, with the smaller X and Y in StartPoint and the
        ''' larger in EndPoint. Angles are in radians and sweep upward from StartAngle. Y grows
        ''' toward pi/2, so the top of the circle is CenterY + Radius.
        ''' </summary>
        Public Shared Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
            Dim mdRbReturn As New RadiusBox
            Dim iEndAngle As Double
            Dim mdNormEndAngle As Double
            Dim mdXStart As Double
            Dim mdXEnd As Double
            Dim mdYStart As Double
            Dim mdYEnd As Double
            Dim mdTempAng As Double
            Dim blnFullCircle As Boolean
            ' A negative sweep is turned around so it starts at its other end, which leaves the
            ' same arc with a positive sweep.
            If ArcAngle < 0 Then
                StartAngle = StartAngle + ArcAngle
                ArcAngle = Math.Abs(ArcAngle)
            End If
            ' The end is taken before normalizing, and both angles are then shifted by the same
            ' whole turns. That keeps End minus Start equal to the sweep, so the end can exceed
            ' 2*pi when the arc crosses angle 0.
            iEndAngle = StartAngle + ArcAngle
            'Get Our Start Angle Between 0 and 360 but make the End angle anything
            Do While StartAngle < 0
                StartAngle = StartAngle + 2 * Math.PI
                iEndAngle = iEndAngle + 2 * Math.PI
            Loop
            Do While StartAngle >= 2 * Math.PI
                StartAngle = StartAngle - 2 * Math.PI
                iEndAngle = iEndAngle - 2 * Math.PI
            Loop
            'Get a copy of our End angle between 0 and 360
            mdNormEndAngle = iEndAngle
            ' The loop uses > rather than >=, so an end of exactly 2*pi stays 2*pi.
            Do While mdNormEndAngle > 2 * Math.PI
                mdNormEndAngle = mdNormEndAngle - 2 * Math.PI
            Loop
            ' *********************************************************
            'This Procedure goes full clockwise when calculating the radii
            ' *********************************************************
            blnFullCircle = False
            ' The 0.0001 tolerance lets a sweep that falls just short of a full turn through
            ' rounding count as a full circle.
            If ArcAngle + 0.0001 >= 2 * Math.PI Then blnFullCircle = True
            'Find the Left most point
            If blnFullCircle OrElse ((StartAngle <= Math.PI) AndAlso (iEndAngle >= Math.PI)) OrElse ((StartAngle >= Math.PI) AndAlso (iEndAngle >= 3 * Math.PI)) Then
                ' The arc holds angle pi when the sweep passes it directly, or when it starts past
                ' pi and wraps round to 3*pi. Then the leftmost point of the circle itself is
                ' reached.
                mdXStart = CenterX - Radius
            Else
                ' Otherwise the leftmost point is the endpoint nearest to pi. Example: start 0 and
                ' sweep pi/2 give distances pi and pi/2. The minimum is pi/2, cos is 0, so the
                ' left edge is CenterX.
                mdTempAng = Math.Min(Math.Abs(Math.PI - StartAngle), Math.Abs(Math.PI - mdNormEndAngle))
                mdXStart = CenterX - Radius * Math.Cos(mdTempAng)
            End If
            'Find the right most point
            If (blnFullCircle) OrElse iEndAngle >= 2 * Math.PI Then
                ' The start is in [0, 2*pi), so the arc crosses angle 0 exactly when its end
                ' reaches 2*pi.
                mdXEnd = CenterX + Radius
            Else
                mdTempAng = Math.Min(cw(StartAngle), cw(mdNormEndAngle))
                mdXEnd = CenterX + Radius * Math.Cos(mdTempAng)
            End If
            'Find the Lowest point
            If blnFullCircle OrElse ((StartAngle < 3 * Math.PI / 2) AndAlso (iEndAngle > 3 * Math.PI / 2)) OrElse ((StartAngle > 3 * Math.PI / 2) AndAlso (iEndAngle > 7 * Math.PI / 2)) Then
                ' These tests use strict comparisons, unlike the other three, so an arc that only
                ' touches 3*pi/2 at an endpoint goes through the cx branch. That branch gives the
                ' same CenterY - Radius.
                mdYStart = CenterY - Radius
            Else
                mdTempAng = Math.Min(cx(StartAngle), cx(mdNormEndAngle))
                mdYStart = CenterY - Radius * Math.Cos(mdTempAng)
            End If
            'Find the highest point
            If blnFullCircle OrElse ((StartAngle <= Math.PI / 2) AndAlso (iEndAngle >= Math.PI / 2)) OrElse ((StartAngle >= Math.PI / 2) AndAlso (iEndAngle >= 5 * Math.PI / 2)) Then
                ' Example: centre (0,0), radius 10, start pi/4 and sweep pi/2 give an end of
                ' 3*pi/4. That range holds pi/2, so the top is 10. Left and right both use a
                ' nearest distance of pi/4, giving about -7.07 and 7.07. The bottom uses 3*pi/4,
                ' so cos is about -0.707 and the bottom is 7.07.
                mdYEnd = CenterY + Radius
            Else
                mdTempAng = Math.Min(cy(StartAngle), cy(mdNormEndAngle))
                mdYEnd = CenterY + Radius * Math.Cos(mdTempAng)
            End If
            ' The doubles are cast to Single when the two corners are built.
            mdRbReturn.StartPoint = New Point(CType(mdXStart, Single), CType(mdYStart, Single))
            mdRbReturn.EndPoint = New Point(CType(mdXEnd, Single), CType(mdYEnd, Single))
            GetArcWidthHeight = mdRbReturn
        End Function
        ''' <summary>
        ''' Settles the joint between two segments. The joinery angle is chosen first, then
        ''' GetOffsetSettings is called with CrazyArray, the joint construction and the joint type.
        ''' Whatever values those hold afterwards are written on both ends of the joint and used for
        ''' the cut angles. The returned array has two elements.
        ''' </summary>
        Public Shared Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
            Dim JointType As ConstructionType
            Dim iJT As ComponentJointTypes
            Dim CrazyArray(1) As Single
            ' The joint type starts as the enum's zero value, not as any named member.
            iJT = CType(0, ComponentJointTypes)
            Dim JoineryAngle As Single
            JoineryAngle = GetJoineryAngle(oCompSeg1, oCompSeg2)
            GetOffsetSettings(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, JointType, JoineryAngle, iJT, CrazyArray)
            ' When oCompSeg1 comes first, the joint is its end and oCompSeg2's start. Otherwise
            ' the joint is oCompSeg1's start and oCompSeg2's end.
            If oCompSeg1First Then
                oCompSeg2.EndWorkStartPoint.JointType = iJT
                oCompSeg2.EndWorkStartPoint.JointConstruction = JointType
                oCompSeg1.EndWorkEndPoint.JointType = iJT
                oCompSeg1.EndWorkEndPoint.JointConstruction = JointType
            Else
                oCompSeg1.EndWorkStartPoint.JointType = iJT
                oCompSeg1.EndWorkStartPoint.JointConstruction = JointType
                oCompSeg2.EndWorkEndPoint.JointType = iJT
                oCompSeg2.EndWorkEndPoint.JointConstruction = JointType
            End If
            ' Only a pair of lines also goes through CalculateLineCutAngle. A pair of arcs and a
            ' mixed pair each get only the between-points calculation.
            If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then
                CalculateCutAngleBetweenPoints(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, JointType, JoineryAngle)
                CalculateLineCutAngle(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, JointType, JoineryAngle)
            ElseIf (oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius) Then
                CalculateCutAngleBetweenPoints(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, JointType, JoineryAngle)
            Else 'One is a radius and one is a line.
                CalculateCutAngleBetweenPoints(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, JointType, JoineryAngle)
            End If
            ' The array is handed back as it stands after GetOffsetSettings.
            GetSettings = CrazyArray
        End Function
        ''' <summary>
        ''' GET JOINERY ANGLE!!!!
        ''' </summary>
        ''' <param name="oCompSeg1">The First Seg</param>
        ''' <param name="oCompSeg2">The Second Seg</param>
        ''' <returns>Joinery Angle</returns>
        ''' <remarks></remarks>
        Private Shared Function GetJoineryAngle(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment) As Single
            ' Chooses between oCompSeg1's JoineryStartAngle and JoineryEndAngle. The choice
            ' depends on whether a point of oCompSeg1 lies within ThirtySecondLine, on both axes,
            ' of a point of oCompSeg2. When neither segment is a line, the result is 0.
            Dim ex As Double
            Dim ey As Double
            Dim sx As Double
            Dim sy As Double
            Dim JoineryAngle As Single
            JoineryAngle = 0
            Dim CurrentWorkAngle As Single
            CurrentWorkAngle = 0
            If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then
                If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line) Then
                    ex = oCompSeg1.LineSeg.StartX
                    ey = oCompSeg1.LineSeg.StartY
                Else
                    ' For an arc, the point is taken at StartAngle + EndAngle on its circle.
                    CurrentWorkAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                    ex = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Math.Cos(CurrentWorkAngle)
                    ey = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Math.Sin(CurrentWorkAngle)
                End If
                If (oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then
                    ' For a line the second point is its end, while the first segment's point
                    ' (above) is its start.
                    sx = oCompSeg2.LineSeg.EndX
                    sy = oCompSeg2.LineSeg.EndY
                Else
                    CurrentWorkAngle = oCompSeg2.RadSeg.StartAngle
                    sx = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Math.Cos(CurrentWorkAngle)
                    sy = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Math.Sin(CurrentWorkAngle)
                End If
                ' Both the X and Y differences must be strictly less than ThirtySecondLine. A gap
                ' exactly equal to it falls through to JoineryEndAngle.
                If (ex + ThirtySecondLine > sx And ex - ThirtySecondLine < sx) And (ey + ThirtySecondLine > sy And ey - ThirtySecondLine < sy) Then
                    JoineryAngle = CType(oCompSeg1.JoineryStartAngle, Single)
                Else
                    JoineryAngle = CType(oCompSeg1.JoineryEndAngle, Single)
                End If
            End If
            GetJoineryAngle = JoineryAngle
        End Function
    End Class 'CalcComLengthHelpers
#End Region
End Class
