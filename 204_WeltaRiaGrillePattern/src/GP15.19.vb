' Computes the lengths and geometry of a closed loop of line and arc segments, plus the box around
' each arc that this needs. CalcCompLengths copies the input, orders it with TrimSegments and
' drops side segments that do not meet a neighbour. It then walks the loop, treating neighbours as
' cyclic, to set joinery angles, offset radii, connection points, arc sweeps and signed lengths,
' and calls GetArcWidthHeight for each arc's box. Finally it stores the overall bounding area on
' the first element, removes non-positive lengths and recurses on what remains. The CompSettings
' passed ByRef may be changed for the caller.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.CommonLibrary
Partial Public Class GP15
	Inherits clsGrillePattern
	
	''' <summary>
	''' Returns a new array. The caller's elements are only touched so that each element's Seg and
	''' its typed LineSeg or RadSeg point at the same object. Neighbours are cyclic: index 0's
	''' previous is the last element, and the last element's next is index 0.
	''' </summary>
	Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()
		Dim HypotenuseLength As Double
		Dim aSeg(1) As LineSegment
		Dim aLineSeg As LineSegment
		Dim ConnectionLoc As Point
		Dim LengthA, LengthB, LengthC As Double
        Dim i, ii As Integer
		Dim Theta As Double
		Dim aSetting(1) As Single
		Dim aRadSeg(1) As RadiusSegment
		Dim aRadiusSeg As RadiusSegment
		Dim oCompSeg, aCompSeg As CompSegment
        ' Only Orientation and fresh geometry are copied into oCompSegs2, so every computed field
        ' (radii, angles, points, lengths) starts from its default on each pass, recursive passes
        ' included.
        Dim oCompSegs2(UBound(oCompSegs)) As CompSegment
		Dim oCompSegs3() As CompSegment
		Dim bFound As Boolean
		Dim MinIndex As Integer = 0
		Dim ConnectionSides() As Integer
		Dim CSCount As Integer = 0
		Dim Angle, CenterAngle As Double
        Dim MinStartX, MinStartY, MaxEndX, MaxEndY As Single
        Dim StartX, StartY, EndX, EndY As Single
		Dim bFound2 As Boolean
		Dim RadiusEndAngle, RadiusStartAngle, SweepAngle As Double
		
		'first copy all of the comp segments into a new array
		'if the comp segment is a line segment then a new line segment will
		'be added to the list with a length equal to the component segment
		For i = 0 To UBound(oCompSegs)
			oCompSegs2(i).Orientation = oCompSegs(i).Orientation
			If Not oCompSegs(i).Seg Is Nothing Then
				If oCompSegs(i).Seg.SegmentType = SegmentTypes.LineType Then
					aLineSeg = oCompSegs(i).Seg
					' Building new segment objects keeps later edits to the working copies off the
					' caller's geometry.
					oCompSegs2(i).LineSeg = New LineSegment(aLineSeg.StartX, aLineSeg.StartY, aLineSeg.EndX, aLineSeg.EndY)
					oCompSegs2(i).Seg = oCompSegs2(i).LineSeg
					' Option Strict Off lets Seg be assigned to the typed LineSeg or RadSeg field
					' without a cast. A Seg that is Nothing is filled from whichever typed field
					' is set.
					oCompSegs(i).LineSeg = oCompSegs(i).Seg
				Else
					aRadiusSeg = oCompSegs(i).Seg
					oCompSegs2(i).RadSeg = New RadiusSegment(aRadiusSeg.Radius, aRadiusSeg.CenterX, aRadiusSeg.CenterY, aRadiusSeg.StartAngle, aRadiusSeg.EndAngle)
					oCompSegs2(i).Seg = oCompSegs2(i).RadSeg
					oCompSegs(i).RadSeg = oCompSegs(i).Seg
				End If
			ElseIf Not oCompSegs(i).LineSeg Is Nothing Then
				oCompSegs2(i).LineSeg = New LineSegment(oCompSegs(i).LineSeg.StartX, oCompSegs(i).LineSeg.StartY, oCompSegs(i).LineSeg.EndX, oCompSegs(i).LineSeg.EndY)
				oCompSegs2(i).Seg = oCompSegs2(i).LineSeg
				oCompSegs(i).Seg = oCompSegs(i).LineSeg
			ElseIf Not oCompSegs(i).RadSeg Is Nothing Then
				oCompSegs2(i).RadSeg = New RadiusSegment(oCompSegs(i).RadSeg.Radius, oCompSegs(i).RadSeg.CenterX, oCompSegs(i).RadSeg.CenterY, oCompSegs(i).RadSeg.StartAngle, oCompSegs(i).RadSeg.EndAngle)
				oCompSegs2(i).Seg = oCompSegs2(i).RadSeg
				oCompSegs(i).Seg = oCompSegs(i).RadSeg
			End If
		Next i
		
		'make sure the comp segments are in the proper order
		Call TrimSegments(oCompSegs2)
		
		'now find the side segments that do not connect to their neighbours
		CSCount = 0
		' A left or right side is listed in ConnectionSides when its joint with either neighbour,
		' computed with zero offsets, has a NaN X or Y. An index can be listed twice, which is
		' harmless because removal only tests membership. Other orientations are never listed.
		For i = 0 To UBound(oCompSegs2)
			If oCompSegs2(i).Orientation = CSOrientation.LeftSide Or oCompSegs2(i).Orientation = CSOrientation.RightSide Then
				If i > 0 Then
					ConnectionLoc = GetConnectionLoc(oCompSegs2(i - 1), oCompSegs2(i), 0, 0)
				Else
					ConnectionLoc = GetConnectionLoc(oCompSegs2(UBound(oCompSegs2)), oCompSegs2(i), 0, 0)
				End If
				If Not ConnectionLoc Is Nothing Then
					If Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y) Then
						ReDim Preserve ConnectionSides(CSCount)
						ConnectionSides(CSCount) = i
						CSCount += 1
					End If
				End If
				If i < UBound(oCompSegs2) Then
					ConnectionLoc = GetConnectionLoc(oCompSegs2(i), oCompSegs2(i + 1), 0, 0)
				Else
					ConnectionLoc = GetConnectionLoc(oCompSegs2(i), oCompSegs2(0), 0, 0)
				End If
				If Not ConnectionLoc Is Nothing Then
					If Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y) Then
						ReDim Preserve ConnectionSides(CSCount)
						ConnectionSides(CSCount) = i
						CSCount += 1
					End If
				End If
			End If
		Next i
		
		'trim the comp segments to get rid of the connection sides
		ReDim oCompSegs3(0)
		MinIndex = 0
		' The unlisted segments are copied in their original order into oCompSegs3, which then
		' replaces the working array. With nothing listed, the working array is kept as it is.
		If CSCount > 0 Then
			For i = 0 To UBound(oCompSegs2)
				bFound = True
				For ii = 0 To UBound(ConnectionSides)
					If ConnectionSides(ii) = i Then
						bFound = False
					End If
				Next ii
				If bFound Then
					ReDim Preserve oCompSegs3(MinIndex)
					oCompSegs3(MinIndex) = oCompSegs2(i)
					MinIndex += 1
				End If
			Next i
			oCompSegs2 = oCompSegs3
		End If
		
		'reset all of the segment's start and end cut angles and also set the
		'other side radius for the segments
		For i = 0 To UBound(oCompSegs2)
			oCompSegs2(i).StartCutAngle = -1
			oCompSegs2(i).EndCutAngle = -1
			If oCompSegs2(i).Seg.SegmentType = SegmentTypes.LineType Then
				oCompSegs2(i).LineSeg = oCompSegs2(i).Seg
			Else
				oCompSegs2(i).RadSeg = oCompSegs2(i).Seg
				' The sign of the arc's EndAngle picks the side the offsets go to. For example,
				' Radius 20, HeadO 1 and HeadT 2 give OSRadius 23 and ISRadius 21 when EndAngle >
				' 0, and 17 and 19 otherwise.
				If oCompSegs2(i).RadSeg.EndAngle > 0 Then
					oCompSegs2(i).OSRadius = oCompSegs2(i).RadSeg.Radius + CS.HeadO + CS.HeadT
					oCompSegs2(i).ISRadius = oCompSegs2(i).RadSeg.Radius + CS.HeadO
				Else
					oCompSegs2(i).OSRadius = oCompSegs2(i).RadSeg.Radius - CS.HeadO - CS.HeadT
					oCompSegs2(i).ISRadius = oCompSegs2(i).RadSeg.Radius - CS.HeadO
				End If
			End If
			
			If i = 0 Then
				ii = UBound(oCompSegs2)
			Else
				ii = i - 1
			End If
			aCompSeg = oCompSegs2(ii)
			
			' For two lines, the law of cosines is applied to a triangle of the previous segment
			' (A), the current one (B) and the closing side from the previous start to the current
			' end (C). For example, (0,0)-(10,0) then (10,0)-(10,10) gives cosine
			' (100+100−200)/200 = 0, so the angle is π/2. Two arcs set neither joinery angle.
			If oCompSegs2(i).Seg.SegmentType = SegmentTypes.LineType And aCompSeg.Seg.SegmentType = SegmentTypes.LineType Then
				aSeg(0) = aCompSeg.Seg
				aSeg(1) = oCompSegs2(i).LineSeg
				LengthA = System.Math.Sqrt(System.Math.Pow(aSeg(0).StartX - aSeg(0).EndX, 2) + System.Math.Pow(aSeg(0).StartY - aSeg(0).EndY, 2))
				LengthB = System.Math.Sqrt(System.Math.Pow(aSeg(1).StartX - aSeg(1).EndX, 2) + System.Math.Pow(aSeg(1).StartY - aSeg(1).EndY, 2))
				LengthC = System.Math.Sqrt(System.Math.Pow(aSeg(0).StartX - aSeg(1).EndX, 2) + System.Math.Pow(aSeg(0).StartY - aSeg(1).EndY, 2))
				
				'set both of the start and end joinery cut angles for both segments
				Angle = System.Math.Acos((System.Math.Pow(LengthA, 2) + System.Math.Pow(LengthB, 2) - System.Math.Pow(LengthC, 2)) / (2 * LengthA * LengthB))
				oCompSegs2(i).JoineryStartAngle = Angle
				
				oCompSegs2(ii).JoineryEndAngle = Angle
			ElseIf oCompSegs2(i).Seg.SegmentType = SegmentTypes.LineType Or aCompSeg.Seg.SegmentType = SegmentTypes.LineType Then
				' With one line and one arc, aRadSeg(0) holds the arc and aSeg(0) holds the line,
				' whichever of them comes first.
				If oCompSegs2(i).Seg.SegmentType = SegmentTypes.RadType Then
					aRadSeg(0) = oCompSegs2(i).Seg
					aSeg(0) = aCompSeg.Seg
				Else
					aRadSeg(0) = aCompSeg.Seg
					aSeg(0) = oCompSegs2(i).Seg
				End If
				LengthA = System.Math.Sqrt(System.Math.Pow(aSeg(0).StartX - aSeg(0).EndX, 2) + System.Math.Pow(aSeg(0).StartY - aSeg(0).EndY, 2))
				
				'set both of the start and end joinery cut angles for both segments
				If oCompSegs2(i).Seg.SegmentType = SegmentTypes.RadType Then
					LengthB = System.Math.Sqrt(System.Math.Pow(aRadSeg(0).CenterX - aSeg(0).EndX, 2) + System.Math.Pow(aRadSeg(0).CenterY - aSeg(0).EndY, 2))
					LengthC = System.Math.Sqrt(System.Math.Pow(aRadSeg(0).CenterX - aSeg(0).StartX, 2) + System.Math.Pow(aRadSeg(0).CenterY - aSeg(0).StartY, 2))
					Angle = System.Math.Acos((System.Math.Pow(LengthA, 2) + System.Math.Pow(LengthB, 2) - System.Math.Pow(LengthC, 2)) / (2 * LengthA * LengthB))
					
					Theta = GetAngle(CDbl(aRadSeg(0).CenterX), CDbl(aRadSeg(0).CenterY), CDbl(aSeg(0).EndX), CDbl(aSeg(0).EndY))
					If Theta > System.Math.PI / 2 Then
						Angle = System.Math.PI / 2 + Angle
					Else
						Angle = System.Math.PI / 2 - Angle
					End If
				Else
					LengthB = System.Math.Sqrt(System.Math.Pow(aRadSeg(0).CenterX - aSeg(0).StartX, 2) + System.Math.Pow(aRadSeg(0).CenterY - aSeg(0).StartY, 2))
					LengthC = System.Math.Sqrt(System.Math.Pow(aRadSeg(0).CenterX - aSeg(0).EndX, 2) + System.Math.Pow(aRadSeg(0).CenterY - aSeg(0).EndY, 2))
					Angle = System.Math.Acos((System.Math.Pow(LengthA, 2) + System.Math.Pow(LengthB, 2) - System.Math.Pow(LengthC, 2)) / (2 * LengthA * LengthB))
					Theta = GetAngle(CDbl(aRadSeg(0).CenterX), CDbl(aRadSeg(0).CenterY), CDbl(aSeg(0).StartX), CDbl(aSeg(0).StartY))
					If Theta > System.Math.PI / 2 Then
						Angle = System.Math.PI / 2 - Angle
					Else
						Angle = System.Math.PI / 2 + Angle
					End If
				End If
				
				oCompSegs2(i).JoineryStartAngle = Angle
				oCompSegs2(ii).JoineryEndAngle = Angle
				
			End If
		Next i
		
		'update the settings to equal the left and right side if not alread set
		If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
			CS.LeftSideO = CS.SideO
			CS.RightSideO = CS.SideO
			CS.LeftSideT = CS.SideT
			CS.RightSideT = CS.SideT
		End If
		
		'get the start and end points for all segments
		For i = 0 To UBound(oCompSegs2)
			oCompSeg = oCompSegs2(i)
			'get the location of the start point
			If i = 0 Then
				aCompSeg = oCompSegs2(UBound(oCompSegs2))
			Else
				aCompSeg = oCompSegs2(i - 1)
			End If
			' GetSettings returns two offsets. They are passed in the order of GetConnectionLoc's
			' two segments, so the pair is swapped for the start joint (previous first) compared
			' with the end joint (current first).
			aSetting = GetSettings(oCompSeg, aCompSeg, CS, False)
			ConnectionLoc = GetConnectionLoc(aCompSeg, oCompSeg, aSetting(1), aSetting(0))
			oCompSeg.StartPoint = ConnectionLoc
			
			'only calculate the radius starting angle for the radius segment
			If oCompSeg.Seg.SegmentType = SegmentTypes.RadType Then
				'calculate the radius angle
				RadiusStartAngle = GetAngle(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
				oCompSeg.RadiusEndAngle = RadiusStartAngle
			End If
			
			'get the location of the end point
			If i = UBound(oCompSegs2) Then
				aCompSeg = oCompSegs2(0)
			Else
				aCompSeg = oCompSegs2(i + 1)
			End If
			aSetting = GetSettings(oCompSeg, aCompSeg, CS, True)
			ConnectionLoc = GetConnectionLoc(oCompSeg, aCompSeg, aSetting(0), aSetting(1))
			oCompSeg.EndPoint = ConnectionLoc
			
			'only calculate the radius ending angle for the radius segment
			If oCompSeg.Seg.SegmentType = SegmentTypes.RadType Then
				'calculate the radius angle
				RadiusEndAngle = GetAngle(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
				oCompSeg.RadiusStartAngle = RadiusEndAngle
				
				'calculate the radius sweep (angular length)
				Theta = 10 * System.Math.PI / 180 '10 degrees used tolerence for the angle
				' And binds tighter than Or here, giving (RadiusEndAngle > RadiusStartAngle with
				' EndAngle > 0) or (RadiusEndAngle < RadiusStartAngle with EndAngle ≤ 0). Inside
				' this case, a pair straddling 0 is unwrapped by 2π.
				If oCompSeg.RadiusEndAngle > oCompSeg.RadiusStartAngle And oCompSeg.RadSeg.EndAngle > 0 Or oCompSeg.RadiusEndAngle < oCompSeg.RadiusStartAngle And oCompSeg.RadSeg.EndAngle <= 0 Then
					If oCompSeg.RadiusEndAngle > 3 * System.Math.PI / 2 And oCompSeg.RadiusEndAngle < 2 * System.Math.PI And oCompSeg.RadiusStartAngle > 0 And oCompSeg.RadiusStartAngle < System.Math.PI / 2 Then
						oCompSeg.RadiusSweepAngle = 2 * System.Math.PI - oCompSeg.RadiusEndAngle + oCompSeg.RadiusStartAngle
					Else
						oCompSeg.RadiusSweepAngle = oCompSeg.RadiusEndAngle - oCompSeg.RadiusStartAngle
					End If
				ElseIf oCompSeg.RadiusStartAngle >= 3 * System.Math.PI / 2 - Theta And oCompSeg.RadiusStartAngle <= 2 * System.Math.PI + Theta And oCompSeg.RadiusEndAngle >= 0 - Theta And oCompSeg.RadiusEndAngle <= System.Math.PI / 2 + Theta Then
					oCompSeg.RadiusSweepAngle = 2 * System.Math.PI - oCompSeg.RadiusStartAngle + oCompSeg.RadiusEndAngle
				ElseIf oCompSeg.RadiusEndAngle >= 3 * System.Math.PI / 2 - Theta And oCompSeg.RadiusEndAngle <= 2 * System.Math.PI + Theta And oCompSeg.RadiusStartAngle >= 0 - Theta And oCompSeg.RadiusStartAngle <= System.Math.PI / 2 + Theta Then
					oCompSeg.RadiusSweepAngle = oCompSeg.RadiusEndAngle - 2 * System.Math.PI - oCompSeg.RadiusStartAngle
				Else
					' Remaining pairs get 2π less their difference. The result is negated when
					' EndAngle is negative and RadiusStartAngle is the smaller angle.
					If oCompSeg.RadSeg.EndAngle < 0 And oCompSeg.RadiusStartAngle < oCompSeg.RadiusEndAngle Then
						oCompSeg.RadiusSweepAngle = -(2 * System.Math.PI - (oCompSeg.RadiusEndAngle - oCompSeg.RadiusStartAngle))
					Else
						oCompSeg.RadiusSweepAngle = 2 * System.Math.PI - (oCompSeg.RadiusStartAngle - oCompSeg.RadiusEndAngle)
					End If
				End If
				' An exactly zero sweep becomes 359.75°, so coincident end points are treated as a
				' nearly full circle.
				If oCompSeg.RadiusSweepAngle = 0 Then oCompSeg.RadiusSweepAngle = 359.75 * System.Math.PI / 180
			End If
			
			'get the length of the comp segment
			If oCompSeg.Seg.SegmentType = SegmentTypes.LineType Then
				' A line's length is the start-to-end distance projected onto its own LineSeg
				' direction. For example, points (0,0) and (10,1) on a line at angle 0 give a
				' hypotenuse of ≈10.05 and an angle difference of ≈0.0997, so the length is ≈10.0.
				' A span running against the line gives a negative length.
				Angle = GetAngle(oCompSeg.LineSeg)
				
				HypotenuseLength = System.Math.Sqrt(System.Math.Pow(oCompSeg.EndPoint.X - oCompSeg.StartPoint.X, 2) + System.Math.Pow(oCompSeg.EndPoint.Y - oCompSeg.StartPoint.Y, 2))
				
				' find the angle of the segment
				CenterAngle = Math.Abs(GetAngle(oCompSeg.StartPoint.X, oCompSeg.StartPoint.Y, oCompSeg.EndPoint.X, oCompSeg.EndPoint.Y) - Angle)
				
				' calculate the length of the segment using the angle
				oCompSeg.CompLength = HypotenuseLength * System.Math.Cos(CenterAngle)
			Else
				SweepAngle = oCompSeg.RadiusSweepAngle
				' Arc length is measured on OSRadius: 23 × 0.5 gives 11.5. It is made negative
				' when the sign of the sweep disagrees with the sign of EndAngle.
				If (oCompSeg.RadSeg.EndAngle < 0 And SweepAngle < 0) Or (oCompSeg.RadSeg.EndAngle >= 0 And SweepAngle >= 0) Then
					oCompSeg.CompLength = System.Math.Abs(oCompSeg.OSRadius * SweepAngle)
				Else
					oCompSeg.CompLength = -System.Math.Abs(oCompSeg.OSRadius * SweepAngle)
				End If
				
				'calculate the outer radius box to be used in a later calculation
				oCompSeg.RadiusBox = GetArcWidthHeight(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, oCompSeg.OSRadius, oCompSeg.RadiusStartAngle, SweepAngle)
			End If
			
			oCompSegs2(i) = oCompSeg
		Next i
		
		'correct the orientation for typos
		For i = 0 To UBound(oCompSegs2)
			' This runs after the lengths are settled, so a corrected orientation only reaches
			' GetSettings on a recursive pass, which copies Orientation from its input.
			If oCompSegs2(i).Seg.SegmentType = SegmentTypes.LineType Then
				If oCompSegs2(i).Orientation = CSOrientation.Head Then
					' A Head line whose X ends lie within 1/32 of each other counts as vertical:
					' it becomes LeftSide when Y increases from start to end, and RightSide
					' otherwise.
					If oCompSegs2(i).LineSeg.StartX + CSng(1 / 32) > oCompSegs2(i).LineSeg.EndX And oCompSegs2(i).LineSeg.StartX - CSng(1 / 32) < oCompSegs2(i).LineSeg.EndX Then
						If oCompSegs2(i).LineSeg.StartY < oCompSegs2(i).LineSeg.EndY Then
							oCompSegs2(i).Orientation = CSOrientation.LeftSide
						Else
							oCompSegs2(i).Orientation = CSOrientation.RightSide
						End If
					End If
				End If
			ElseIf oCompSegs2(i).Seg.SegmentType = SegmentTypes.RadType Then
				' An arc with no orientation becomes a Head.
				If oCompSegs2(i).Orientation = CSOrientation.None Then
					oCompSegs2(i).Orientation = CSOrientation.Head
				End If
			End If
		Next i
		
		'start by calculating the outer bounding area of the composite curtain side
		For i = 0 To UBound(oCompSegs2)
			' Arcs with a positive OSRadius contribute their box corners. Lines, whose OSRadius is
			' never set here, contribute their two end points.
			If oCompSegs2(i).OSRadius > 0 Then
				MinStartX = oCompSegs2(i).RadiusBox.StartPoint.X
				MinStartY = oCompSegs2(i).RadiusBox.StartPoint.Y
				MaxEndX = oCompSegs2(i).RadiusBox.EndPoint.X
				MaxEndY = oCompSegs2(i).RadiusBox.EndPoint.Y
			Else
				MinStartX = oCompSegs2(i).StartPoint.X
				MinStartY = oCompSegs2(i).StartPoint.Y
				MaxEndX = oCompSegs2(i).EndPoint.X
				MaxEndY = oCompSegs2(i).EndPoint.Y
			End If
			
			' The first element seeds the extremes, and every element then widens them. Both
			' points are tested because a segment's start need not hold its smaller coordinate.
			If i = 0 Then
				StartX = MinStartX
				StartY = MinStartY
				EndX = MaxEndX
				EndY = MaxEndY
			End If
			
			If StartX > MinStartX Then StartX = MinStartX
			If StartX > MaxEndX Then StartX = MaxEndX
			If EndY < MinStartY Then EndY = MinStartY
			If EndY < MaxEndY Then EndY = MaxEndY
			If EndX < MinStartX Then EndX = MinStartX
			If EndX < MaxEndX Then EndX = MaxEndX
			If StartY > MinStartY Then StartY = MinStartY
			If StartY > MaxEndY Then StartY = MaxEndY
		Next i
		
		'check to make sure that the directional components are calculated properly
		bFound2 = False
		For i = 0 To UBound(oCompSegs2)
			bFound2 = True
		Next i
		
		'set the overall area of the composite curtain side
		If bFound2 Then
			' Only element 0 carries the overall area.
			oCompSegs2(0).OAStartX = StartX
			oCompSegs2(0).OAStartY = StartY
			oCompSegs2(0).OAWidth = EndX - StartX
			oCompSegs2(0).OAHeight = EndY - StartY
		End If
		
		'get rid of all comp segments who have zero length
		ReDim oCompSegs3(0)
		MinIndex = 0
		For i = 0 To UBound(oCompSegs2)
			' Zero and negative lengths are both dropped.
			If oCompSegs2(i).CompLength > 0 Then
				ReDim Preserve oCompSegs3(MinIndex)
				oCompSegs3(MinIndex) = oCompSegs2(i)
				MinIndex += 1
			End If
		Next i
		
		'recursive call this function if there are comp segments need to be trimmed
		'from the last pass of this function
		If UBound(oCompSegs2) <> UBound(oCompSegs3) AndAlso UBound(oCompSegs3) > 0 Then
			oCompSegs2 = CalcCompLengths(oCompSegs3, CS)
		End If
		
		'set the function to return the newly created comp segment array
		CalcCompLengths = oCompSegs2
	End Function
	
    ''' <summary>
    ''' Returns the arc's axis-aligned box, with StartPoint holding (MinX, MinY) and EndPoint
    ''' holding (MaxX, MaxY); angles are in radians.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        ' make all negative arc angles positive
        If ArcAngle < 0 Then
            ' For example, StartAngle 1.0 with ArcAngle −0.5 becomes StartAngle 0.5 with ArcAngle
            ' 0.5, the same arc traced forward.
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Math.Abs(ArcAngle)
        End If

        ' determine the end angle
        Dim EndAngle As Double = StartAngle + ArcAngle

        ' constrict the start and end angle to be less than 2PI
        If StartAngle < 0 Then StartAngle = 2 * Math.PI + StartAngle
        ' At most one 2π is added or removed. An end within 1° past 2π is clamped to 2π. One
        ' farther past wraps, after which EndAngle < StartAngle marks an arc crossing 0: for
        ' example, start 6.0 with arc 0.5 ends at ≈0.217.
        If EndAngle > 2 * Math.PI Then
            If EndAngle > 2 * Math.PI + Math.PI / 180 Then
                EndAngle -= 2 * Math.PI
            Else
                EndAngle = 2 * Math.PI
            End If
        End If

        Dim MinX As Double
        ' An arc through π reaches CenterX − Radius. Otherwise MinX comes from the end point
        ' nearer π, at CenterX − Radius·cos(distance). For example, π/4 to π/2 gives distances
        ' 3π/4 and π/2, so MinX = CenterX.
        If (StartAngle <= Math.PI And EndAngle >= Math.PI) Or (EndAngle < StartAngle And (StartAngle <= Math.PI Or EndAngle >= Math.PI)) Then
            MinX = CenterX - Radius
        Else
            Dim A2 As Double = Math.Abs(Math.PI - StartAngle)
            Dim A3 As Double = Math.Abs(Math.PI - EndAngle)
            Dim Angle As Double
            If A2 < A3 Then
                Angle = A2
            Else
                Angle = A3
            End If
            MinX = CenterX - Radius * Math.Cos(Angle)
        End If

        Dim MaxX As Double
        ' Start ≥ End means the arc crosses 0, so MaxX is CenterX + Radius. Otherwise each end
        ' point's distance from 0 is measured either way round and the smaller is used. For
        ' example, π/4 to π/2 gives MaxX = CenterX + 0.707·Radius.
        If StartAngle >= EndAngle Then
            MaxX = CenterX + Radius
        Else
            Dim A2 As Double
            If StartAngle > Math.PI Then
                A2 = 2 * Math.PI - StartAngle
            Else
                A2 = StartAngle
            End If
            Dim A3 As Double
            If EndAngle > Math.PI Then
                A3 = 2 * Math.PI - EndAngle
            Else
                A3 = EndAngle
            End If
            Dim Angle As Double
            If A2 < A3 Then
                Angle = A2
            Else
                Angle = A3
            End If
            MaxX = CenterX + Radius * Math.Cos(Angle)
        End If

        Dim MinY As Double
        ' An arc that passes 3π/2, also one that wraps past 0 and starts at or below or ends at or
        ' above 3π/2, reaches CenterY − Radius.
        If (StartAngle <= 3 * Math.PI / 2 And (EndAngle > 3 * Math.PI / 2 Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= 3 * Math.PI / 2) Then
            MinY = CenterY - Radius
        Else
            ' MinY is CenterY − Radius·cos of the smaller of A2 and A3, the angles the branches
            ' below give for the two end points.
            Dim A2, A3, Angle As Double
            If StartAngle < Math.PI / 2 Then
                A2 = Math.PI / 2 + StartAngle
            ElseIf StartAngle > 3 * Math.PI / 2 Then
                A2 = StartAngle - 3 * Math.PI / 2
            Else
                A2 = 2 * Math.PI - (StartAngle - Math.PI / 2)
            End If
            If EndAngle < Math.PI / 2 Then
                A3 = Math.PI / 2 + EndAngle
            ElseIf EndAngle > 3 * Math.PI / 2 Then
                A3 = EndAngle - 3 * Math.PI / 2
            Else
                A3 = 3 * Math.PI / 2 - EndAngle
            End If
            If A2 < A3 Then
                Angle = A2
            Else
                Angle = A3
            End If
            MinY = CenterY - Radius * Math.Cos(Angle)
        End If

        Dim MaxY As Double
        ' An arc through π/2 reaches CenterY + Radius. Otherwise the end point nearer π/2 is used,
        ' and angles at or above 3π/2 are measured across 0 as 5π/2 − angle; for example, 7π/4
        ' gives 3π/4.
        If (StartAngle <= Math.PI / 2 And EndAngle >= Math.PI / 2) Or (StartAngle > EndAngle And (StartAngle <= Math.PI / 2 Or EndAngle >= Math.PI / 2)) Then
            MaxY = CenterY + Radius
        Else
            Dim A2 As Double
            If StartAngle <= Math.PI / 2 Then
                A2 = Math.PI / 2 - StartAngle
            ElseIf StartAngle >= 3 * Math.PI / 2 Then
                A2 = 5 * Math.PI / 2 - StartAngle
            Else
                A2 = StartAngle - Math.PI / 2
            End If
            Dim A3 As Double
            If EndAngle <= Math.PI / 2 Then
                A3 = Math.PI / 2 - EndAngle
            ElseIf EndAngle >= 3 * Math.PI / 2 Then
                A3 = 5 * Math.PI / 2 - EndAngle
            Else
                A3 = EndAngle - Math.PI / 2
            End If
            Dim Angle As Double
            If A2 < A3 Then
                Angle = A2
            Else
                Angle = A3
            End If
            MaxY = CenterY + Radius * Math.Cos(Angle)
        End If

        ' The Double bounds are narrowed into the points' Single fields, which Option Strict Off
        ' allows without a cast.
        Dim SP As New Point
        SP.X = MinX
        SP.Y = MinY
        GetArcWidthHeight.StartPoint = SP

        Dim EP As New Point
        EP.X = MaxX
        EP.Y = MaxY
        GetArcWidthHeight.EndPoint = EP

    End Function
End Class
