' Works out, for two adjoining component segments of a grille, a pair of offset values and the cut
' angles at their shared joint. The single method first locates the joint and takes a joinery
' angle from the first segment. It then walks a table keyed on the two segments' orientations,
' that angle and a construction type read from the settings, filling a two-element array with the
' first segment's value at index 0 and the second's at index 1. Finally it writes start or end cut
' angles back onto the segments passed by reference, using one of three formulas: both segments
' are lines, both are radius segments, or one of each. Combinations the table does not handle
' leave their offsets at zero.
Imports System.Math
Imports WeltaRia.ClassLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface
Partial Public Class GP13
    Inherits clsGrillePattern
    ''' <summary>
    ''' Takes both segments by reference because their cut angles are written back. In the mixed
    ''' line and radius case, the line held in oCompSeg may also have its Seg and LineSeg replaced
    ''' by a new LineSegment with swapped endpoints. CSettings is only read. oCompSeg1First matters
    ''' only in that mixed case, where it decides whether the line is reversed. Returns a
    ''' two-element Single array: the first segment's value at index 0, the second's at index 1.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        'Set the point noise 
        Dim FloatingPointNoise As Single = 0.03125
        ' Stays at the enum's default value when no branch below assigns it. That value still
        ' steers the Miter test in the cut-angle section.
        Dim eType As ConstructionType
        ' Stays 0 before the cut-angle section when neither segment is a line, because only the
        ' first block assigns it. With 0, every near-PI/2 test and every greater-than-PI/2 test
        ' below fails, so pairs of radius segments take the final Else of each angle test they
        ' reach.
        Dim dJoineryAngle As Double
        ' x and y hold the second segment's joint point, which is compared against the first
        ' segment's point (x1, y1).
        Dim x As Double
        Dim y As Double

        'Create array, add line seg logic
        Dim LocOffset(1) As Single
        'Get Connection Type
        'Is at least one MEASURE is a LINE of Radius
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm Then
            'Find the connection point
            Dim x1 As Double
            Dim y1 As Double

            ' For a line, the first segment's point is its start. For a radius segment, it is the
            ' point on its circle at StartAngle plus EndAngle, computed from CenterX, CenterY and
            ' Radius with Cos and Sin.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm Then
                x1 = oCompSeg1.LineSeg.StartX
                y1 = oCompSeg1.LineSeg.StartY
            Else
                ' dJoineryAngle is borrowed here as a scratch polar angle and is overwritten at
                ' the end of this block.
                dJoineryAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                x1 = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(dJoineryAngle)
                y1 = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(dJoineryAngle)
            End If


            ' The second segment contributes its line end, or, for a radius segment, the point on
            ' its circle at StartAngle alone.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm Then
                x = oCompSeg2.LineSeg.EndX
                y = oCompSeg2.LineSeg.EndY
            Else
                dJoineryAngle = oCompSeg2.RadSeg.StartAngle
                x = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(dJoineryAngle)
                y = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(dJoineryAngle)
            End If

            ' Both coordinates must lie strictly within 0.03125 of each other. So x1 = 10.0 and x
            ' = 10.02 count as the same point, while a difference of exactly 0.03125 does not. A
            ' match takes the first segment's JoineryStartAngle; anything else takes its
            ' JoineryEndAngle.
            If (x1 + FloatingPointNoise > x And x1 - FloatingPointNoise < x) And _
                (y1 + FloatingPointNoise > y And y1 - FloatingPointNoise < y) Then

                dJoineryAngle = oCompSeg1.JoineryStartAngle
            Else
                dJoineryAngle = oCompSeg1.JoineryEndAngle

            End If

        ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.LineSegm AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm Then


        End If



        ' A None orientation on either segment short-circuits the whole table: both entries become
        ' SillO, and eType is left unassigned when the cut-angle section runs.
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            LocOffset(0) = CSettings.SillO
            LocOffset(1) = CSettings.SillO
        Else

            ' The outer Select keys on the first segment's orientation and each inner Select on
            ' the second's. A combination with an empty Case, or with no Case at all, leaves both
            ' entries at 0.
            Select Case oCompSeg1.Orientation
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        ' Sill to Sill assigns nothing, so the result is 0 and 0.
                        Case CSOrientation.Sill

                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            'Now determine joinery - Rectangular
                            If (dJoineryAngle + FloatingPointNoise > PI / 2 And dJoineryAngle - FloatingPointNoise < PI / 2) Then
                                ' SillO is set before the type Select, so index 0 is SillO for
                                ' every RectSill value. Index 1 depends on the type and on whether
                                ' the second segment is the left or the right side; a type not
                                ' listed leaves index 1 at 0.
                                eType = CSettings.RectSill
                                LocOffset(0) = CSettings.SillO
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO
                                        Else
                                            LocOffset(1) = CSettings.RightSideO
                                        End If
                                    ' Miter and LapSillThrough give the same result here, the
                                    ' side's O plus T. Only LapSideThrough uses the side's O
                                    ' alone.
                                    Case ConstructionType.Miter
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If

                                End Select


                                'Now determine joinery - Polygonal
                            ElseIf (dJoineryAngle > PI / 2) Then
                                ' Angles above the rectangular window, for example 2.0 radians,
                                ' read PolyParaSill. Index 0 is set inside each Case here, so only
                                ' Miter adds SillT on the sill.
                                eType = CSettings.PolyParaSill
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        LocOffset(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO
                                        Else
                                            LocOffset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        LocOffset(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        LocOffset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    ' LapHeadThrough is listed with no body, so it leaves both
                                    ' entries at 0.
                                    Case ConstructionType.LapHeadThrough
                                End Select
                                'Now determine joinery - Polygonal
                            Else
                                ' Angles below the window, such as 1.2 radians, read
                                ' PolyPointSill. Each listed type gives the sill SillO plus SillT,
                                ' and only LapSideThrough drops T on the side.
                                eType = CSettings.PolyPointSill
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        LocOffset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO
                                        Else
                                            LocOffset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        LocOffset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        LocOffset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select

                            End If

                        ' Sill followed by either step head assigns nothing.
                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead

                        ' Sill to Head ignores the angle: it reads PolyPointSill when both
                        ' segments are lines and RadEyeSill otherwise. LapSideThrough has no Case
                        ' here, so it yields 0 and 0.
                        Case CSOrientation.Head
                            'set the connection type
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm Then
                                eType = CSettings.PolyPointSill
                            Else
                                eType = CSettings.RadEyeSill
                            End If

                            Select Case eType
                                Case ConstructionType.LapHeadThrough
                                    LocOffset(0) = CSettings.SillO + CSettings.SillT
                                    LocOffset(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough
                                    LocOffset(0) = CSettings.SillO + CSettings.SillT
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    LocOffset(0) = CSettings.SillO + CSettings.SillT
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                            End Select

                    End Select
                ' Side first mirrors Sill first. Index 0 now holds the side's value, chosen by
                ' whether the first segment is LeftSide or RightSide, and index 1 holds the
                ' sill's.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation

                        Case CSOrientation.Sill

                            'Now determine joinery - Rectangular
                            If (dJoineryAngle + FloatingPointNoise > PI / 2 And dJoineryAngle - FloatingPointNoise < PI / 2) Then
                                ' With RectSill, only LapSillThrough leaves the sill at plain
                                ' SillO; LapSideThrough and Miter both add SillT.
                                eType = CSettings.RectSill
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO
                                End Select

                            ElseIf (dJoineryAngle > PI / 2) Then
                                ' Above the window, PolyParaSill is read. LapSillThrough again
                                ' keeps the sill at SillO, and LapHeadThrough assigns nothing.
                                eType = CSettings.PolyParaSill
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select

                            Else
                                ' Under PolyPointSill, each listed type gives the side its O plus
                                ' T. This differs from the other two ranges, where LapSideThrough
                                ' keeps the side at O.
                                eType = CSettings.PolyPointSill
                                Select Case eType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.SillO + CSettings.SillT
                                End Select

                            End If

                        ' Side to side assigns nothing.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide

                        ' The touching test compares the first segment's line start with the
                        ' second's line end exactly, with no tolerance. On a match, the joint is
                        ' forced to Miter with both O values, and Exit Select leaves the
                        ' orientation Select, skipping the RectHead table below.
                        Case CSOrientation.LeftStepHead
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) = True Then
                                eType = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    LocOffset(0) = CSettings.LeftSideO
                                Else
                                    LocOffset(0) = CSettings.RightSideO
                                End If
                                LocOffset(1) = CSettings.HeadO
                                Exit Select
                            End If

                            ' Reached only when the points differ, so the RectHead setting
                            ' decides. LapHeadThrough keeps the side at O, LapSideThrough adds the
                            ' side's T, and Miter adds T on both.
                            eType = CSettings.RectHead
                            Select Case eType
                                Case ConstructionType.LapHeadThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        LocOffset(0) = CSettings.LeftSideO
                                    Else
                                        LocOffset(0) = CSettings.RightSideO
                                    End If
                                    LocOffset(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    LocOffset(1) = CSettings.HeadO
                                Case ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                            End Select

                        ' This reverses the LeftStepHead case. Here the RectHead table applies
                        ' when the points match exactly, and the forced Miter with plain O values
                        ' applies when they do not.
                        Case CSOrientation.RightStepHead
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) = True Then
                                eType = CSettings.RectHead
                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                End Select
                                ' Exit Select leaves the orientation Select, so the fallback Miter
                                ' lines after it run only for points that do not match.
                                Exit Select
                            End If
                            eType = ConstructionType.Miter
                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                LocOffset(0) = CSettings.LeftSideO
                            Else
                                LocOffset(0) = CSettings.RightSideO
                            End If
                            LocOffset(1) = CSettings.HeadO

                        ' Side to Head counts as rectangular only when both segments are lines and
                        ' the angle lies in the PI/2 window. A radius segment at that angle goes
                        ' on to the next tests instead.
                        Case CSOrientation.Head
                            'Now determine joinery - Rectangular
                            If dJoineryAngle + FloatingPointNoise > PI / 2 And dJoineryAngle - FloatingPointNoise < PI / 2 And (oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm) Then
                                ' Under RectHead, LapHeadThrough and LapSideThrough keep the side
                                ' at O and differ on the head, while Miter adds T on both.
                                ' LapSillThrough leaves both at 0.
                                eType = CSettings.RectHead
                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT

                                    Case ConstructionType.LapSillThrough
                                End Select

                            ElseIf (dJoineryAngle > PI / 2) Then
                                'Sometimes the insidots on the sides need to be miter cut to clear up the cylinder
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                    ' The type comes from the radius-specific setting if either
                                    ' segment is a radius segment, and from the polygon setting
                                    ' otherwise.
                                    eType = CSettings.RadExtEyeSide
                                Else
                                    eType = CSettings.PolyTrapSSide
                                End If

                                'Joinery on Extreme side can never be to 0
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) And (dJoineryAngle + FloatingPointNoise > PI And dJoineryAngle - FloatingPointNoise < PI) Then
                                    ' When a radius segment is involved and the angle lies within
                                    ' 0.03125 of PI, the joint is forced to Miter whatever type
                                    ' was just read. The side value is the matching LeftSide or
                                    ' RightSide sum, falling back to SideO plus SideT when that
                                    ' sum is exactly 0.
                                    eType = ConstructionType.Miter
                                    Dim temp As Single
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide And CSettings.LeftSideO + CSettings.LeftSideT <> 0.0 Then
                                        temp = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And CSettings.RightSideO + CSettings.RightSideT <> 0.0 Then
                                        temp = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        temp = CSettings.SideO + CSettings.SideT
                                    End If
                                    ' Index 0 takes the smaller of the side sum and HeadO plus
                                    ' HeadT. With a side sum of 0.75 and a head sum of 1.0, the
                                    ' result is 0.75 and 1.0.
                                    If CSettings.HeadO + CSettings.HeadT > temp Then

                                        LocOffset(0) = temp
                                    Else
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT

                                    End If
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    ' Exit Select leaves the orientation Select, so the type table
                                    ' below is skipped for this forced Miter.
                                    Exit Select
                                End If

                                ' Without the PI override, the type read above decides.
                                ' LapHeadThrough keeps both entries at O, LapSideThrough adds
                                ' HeadT only, and Miter adds T on both.
                                Select Case eType

                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO
                                        Else
                                            LocOffset(0) = CSettings.RightSideO
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT

                                    Case ConstructionType.LapSillThrough
                                End Select

                            Else
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                    ' Angles below the window, and every angle for two radius
                                    ' segments, read RadQEyeTSide or PolyTrapTSide. Each listed
                                    ' type here gives the side its O plus T.
                                    eType = CSettings.RadQEyeTSide
                                Else
                                    eType = CSettings.PolyTrapTSide
                                End If

                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            End If
                    End Select

                ' Head first: index 0 is the head's value and index 1 the other segment's.
                Case CSOrientation.Head
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            ' A radius segment on either side selects RadEyeSill before the angle
                            ' is tested. Only two lines choose between RectSill inside the PI/2
                            ' window and PolyPointSill outside it.
                            If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                eType = CSettings.RadEyeSill
                            ElseIf (dJoineryAngle + FloatingPointNoise > PI / 2 And dJoineryAngle - FloatingPointNoise < PI / 2) Then
                                eType = CSettings.RectSill
                            Else
                                eType = CSettings.PolyPointSill
                            End If
                            Select Case eType
                                ' Three of the four types give the same pair, HeadO plus HeadT and
                                ' SillO plus SillT. Only LapSillThrough leaves the sill at SillO.
                                Case ConstructionType.LapHeadThrough
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.SillO + CSettings.SillT
                            End Select


                        ' Head to Side repeats the three-range angle split of Side to Head with
                        ' the indices swapped. The head is at index 0, and the side, chosen by the
                        ' second segment's orientation, is at index 1.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            If dJoineryAngle + FloatingPointNoise > PI / 2 And dJoineryAngle - FloatingPointNoise < PI / 2 And (oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm) Then
                                eType = CSettings.RectHead
                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        LocOffset(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        LocOffset(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO
                                        Else
                                            LocOffset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.Miter
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If

                                    Case ConstructionType.LapSillThrough
                                End Select

                            ElseIf (dJoineryAngle > PI / 2) Then
                                'Sometimes the insidots on the sides need to be miter cut to clear up the cylinder
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                    eType = CSettings.RadExtEyeSide
                                Else
                                    eType = CSettings.PolyTrapSSide
                                End If

                                'Joinery on Extreme side can never be to 0
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                    Select Case eType
                                        Case ConstructionType.LapHeadThrough
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                LocOffset(1) = CSettings.LeftSideO
                                            Else
                                                LocOffset(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.Miter
                                            ' Miter reuses the nonzero-sum fallback from the Side
                                            ' to Head case: the left or right side sum when it is
                                            ' nonzero, else SideO plus SideT. The test looks at
                                            ' both orientations, though with the head first it is
                                            ' the second segment that is the side.
                                            If (oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) And CSettings.LeftSideO + CSettings.LeftSideT <> 0.0 Then
                                                'Use the side o+t
                                                LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) And CSettings.RightSideO + CSettings.RightSideT <> 0.0 Then
                                                LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                LocOffset(1) = CSettings.SideO + CSettings.SideT
                                            End If
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT

                                        Case ConstructionType.LapSillThrough
                                        Case Else
                                            ' Case Else only leaves the type Select; the PI check
                                            ' below still runs.
                                            Exit Select
                                    End Select
                                    ' Comparison with PI within FloatingPointNoise. When it holds,
                                    ' it overrides whatever the table above set and gives both
                                    ' entries HeadO plus HeadT.
                                    If dJoineryAngle + FloatingPointNoise > PI And dJoineryAngle - FloatingPointNoise < PI Then
                                        eType = ConstructionType.Miter
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else

                                    ' Without a radius segment, LapHeadThrough and LapSideThrough
                                    ' keep the head at HeadO, and only Miter adds HeadT.
                                    Select Case eType
                                        Case ConstructionType.LapHeadThrough
                                            LocOffset(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            LocOffset(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                LocOffset(1) = CSettings.LeftSideO
                                            Else
                                                LocOffset(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.Miter
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSillThrough
                                    End Select
                                End If

                            Else
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                    ' Below the window, each listed type gives the head HeadO plus
                                    ' HeadT, and the side's value follows the type as in the other
                                    ' ranges.
                                    eType = CSettings.RadQEyeTSide
                                Else
                                    eType = CSettings.PolyTrapTSide
                                End If
                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO
                                        Else
                                            LocOffset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.Miter
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSillThrough
                                End Select

                            End If

                        ' Head to either step head is always Miter. Both entries are HeadO plus
                        ' HeadT when a radius segment is involved, and plain HeadO for two lines.
                        Case CSOrientation.LeftStepHead
                            eType = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm Then
                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                LocOffset(0) = CSettings.HeadO
                                LocOffset(1) = CSettings.HeadO
                            End If

                        ' Same rule as the LeftStepHead case just above.
                        Case CSOrientation.RightStepHead
                            eType = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm Then
                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                LocOffset(0) = CSettings.HeadO
                                LocOffset(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' Two radius segments that continue one another get HeadO plus HeadT
                            ' on both sides without reading any setting. Continuation means one
                            ' arc's StartAngle plus EndAngle exactly equals the other's
                            ' StartAngle. Otherwise RadGothicHead decides.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm Then
                                If oCompSeg1.RadSeg.StartAngle = (oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle) Or (oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle) Then
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    eType = CSettings.RadGothicHead
                                    Select Case eType
                                        Case ConstructionType.LapHeadThrough
                                            ' For LapHeadThrough, the order of the arc centres
                                            ' matters. When the first centre has the larger
                                            ' CenterX, both sides get O plus T; otherwise the
                                            ' second side keeps only HeadO. Types other than
                                            ' LapHeadThrough and Miter leave 0 and 0.
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                                LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                                LocOffset(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                                ' Exit Select leaves the orientation Select, so none of the
                                ' line-based tests below run for two radius segments.
                                Exit Select
                            ElseIf (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm) Then
                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                Exit Select
                            ElseIf (oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                eType = CSettings.PolyClipHead
                                LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                Exit Select
                            End If

                            ' Two sloping lines read PolyPointHead. For LapHeadThrough, StartX
                            ' order and the first segment's joinery angle decide which side keeps
                            ' plain HeadO. For example, first StartX 2 and second StartX 5 with
                            ' JoineryEndAngle 1.8 give HeadO and HeadO plus HeadT.
                            eType = CSettings.PolyPointHead
                            Select Case eType
                                Case ConstructionType.LapHeadThrough
                                    If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                        If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                            LocOffset(0) = CSettings.HeadO
                                            LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                                        End If
                                    Else
                                        ' When the first segment does not start further left, its
                                        ' JoineryStartAngle is tested instead. At or above PI/2
                                        ' both entries are plain HeadO; below it, only the second
                                        ' is.
                                        If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                            LocOffset(0) = CSettings.HeadO
                                            LocOffset(1) = CSettings.HeadO
                                        Else
                                            LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                            LocOffset(1) = CSettings.HeadO
                                        End If
                                    End If
                                ' LapSideThrough and LapSillThrough assign nothing here.
                                Case ConstructionType.LapSideThrough
                                Case ConstructionType.LapSillThrough
                                Case ConstructionType.Miter
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT
                            End Select

                    End Select

                ' LeftStepHead first handles only LeftSide and Head; every other second
                ' orientation gives 0 and 0.
                Case CSOrientation.LeftStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill

                        Case CSOrientation.LeftSide
                            ' An exact match of the first segment's line start with the second's
                            ' line end reads RectHead, with the step head at index 0 and the left
                            ' side at index 1. Otherwise the joint is forced to Miter with HeadO
                            ' and LeftSideO.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) = True Then
                                eType = CSettings.RectHead
                                Select Case eType
                                    Case ConstructionType.LapHeadThrough
                                        LocOffset(0) = CSettings.HeadO
                                        LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        LocOffset(1) = CSettings.LeftSideO
                                    Case ConstructionType.Miter
                                        LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                        LocOffset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSillThrough
                                End Select
                                Exit Select
                            End If
                            eType = ConstructionType.Miter
                            LocOffset(0) = CSettings.HeadO
                            LocOffset(1) = CSettings.LeftSideO


                        Case CSOrientation.RightSide

                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead

                        ' Step head to Head is Miter with plain HeadO on both sides, whatever the
                        ' segment types.
                        Case CSOrientation.Head
                            eType = ConstructionType.Miter
                            LocOffset(0) = CSettings.HeadO
                            LocOffset(1) = CSettings.HeadO
                    End Select

                ' RightStepHead first handles only RightSide and Head.
                Case CSOrientation.RightStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill

                        Case CSOrientation.LeftSide

                        Case CSOrientation.RightSide
                            ' Here an exact match forces Miter with plain O values, and a
                            ' non-match reads RectHead. This is the reverse of the
                            ' LeftStepHead-first case.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) = True Then
                                eType = ConstructionType.Miter
                                LocOffset(0) = CSettings.HeadO
                                LocOffset(1) = CSettings.RightSideO
                                Exit Select
                            End If
                            eType = CSettings.RectHead
                            Select Case eType
                                Case ConstructionType.LapHeadThrough
                                    LocOffset(0) = CSettings.HeadO
                                    LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                Case ConstructionType.LapSideThrough
                                    LocOffset(0) = CSettings.HeadO
                                    LocOffset(1) = CSettings.RightSideO
                                Case ConstructionType.Miter
                                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                                    LocOffset(1) = CSettings.RightSideO + CSettings.RightSideT
                                Case ConstructionType.LapSillThrough
                            End Select

                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead

                        Case CSOrientation.Head
                            eType = ConstructionType.Miter
                            LocOffset(0) = CSettings.HeadO
                            LocOffset(1) = CSettings.HeadO
                    End Select

                ' An OctagonHead first segment ignores the second segment's orientation entirely.
                Case CSOrientation.OctagonHead
                    'The connection was mitre with tangents - this messes up octa to side in window pane joinery
                    eType = ConstructionType.Miter
                    LocOffset(0) = CSettings.HeadO + CSettings.HeadT
                    LocOffset(1) = CSettings.HeadO + CSettings.HeadT

                ' Any other first orientation leaves 0 and 0.
                Case Else
            End Select
        End If

        ' For two lines, the cut angles go on whichever ends meet. If the first segment's start
        ' lies within 0.03125 of the second's end, the first's start and the second's end are cut;
        ' otherwise the second's start and the first's end are cut.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.LineSegm Then
            If eType = ConstructionType.Miter Then

                If (oCompSeg1.LineSeg.StartX + FloatingPointNoise > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - FloatingPointNoise < oCompSeg2.LineSeg.EndX) And _
                    (oCompSeg1.LineSeg.StartY + FloatingPointNoise > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - FloatingPointNoise < oCompSeg2.LineSeg.EndY) Then
                    ' A Miter splits the joint evenly: the cut is PI/2 minus half the joinery
                    ' angle. A right angle (PI/2) gives PI/4, or 45 degrees, on each piece, and
                    ' 2PI/3 gives PI/6.
                    oCompSeg1.StartCutAngle = (PI / 2 - (dJoineryAngle / 2))
                    oCompSeg2.EndCutAngle = (PI / 2 - (dJoineryAngle / 2))
                Else
                    oCompSeg2.StartCutAngle = (PI / 2 - (dJoineryAngle / 2))
                    oCompSeg1.EndCutAngle = (PI / 2 - (dJoineryAngle / 2))
                End If

            Else
                If (oCompSeg1.LineSeg.StartX + FloatingPointNoise > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - FloatingPointNoise < oCompSeg2.LineSeg.EndX) And _
                (oCompSeg1.LineSeg.StartY + FloatingPointNoise > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - FloatingPointNoise < oCompSeg2.LineSeg.EndY) Then
                    ' Any other type cuts by the joinery angle's distance from PI/2. A right angle
                    ' gives 0, and both 2PI/3 and PI/3 give PI/6.
                    oCompSeg1.StartCutAngle = Abs((dJoineryAngle - PI / 2))
                    oCompSeg2.EndCutAngle = Abs((dJoineryAngle - PI / 2))
                Else
                    oCompSeg2.StartCutAngle = Abs((dJoineryAngle - PI / 2))
                    oCompSeg1.EndCutAngle = Abs((dJoineryAngle - PI / 2))

                End If

            End If

        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegm And oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegm Then
            'Chose which line to use as the segment base
            If oCompSeg1.StartCutAngle >= 0 Then
                ' For two radius segments, only the first segment changes. A StartCutAngle of zero
                ' or more zeroes its EndCutAngle, and a negative StartCutAngle is itself set to
                ' zero. The second segment's angles are not touched.
                oCompSeg1.EndCutAngle = 0.0
            Else
                oCompSeg1.StartCutAngle = 0.0
            End If


        Else
            ' In the mixed case, the cut angle is recomputed from two points obtained from
            ' GetConnectionLoc at different offsets, replacing the joinery angle found at the top.
            Dim dHypo As Double
            ' i is the sign applied to the first offset passed to GetConnectionLoc. It becomes -1
            ' whenever the line segment is reversed below.
            Dim i As Integer = 1
            Dim LineSeg As LineSegment
            Dim oCompSeg As CompSegment
            Dim CLoc As New Point
            Dim Line1Loc As New Point
            'Find out which is base

            Dim RadSeg As RadiusSegment
            Dim CompRSeg As CompSegment


            ' If the first segment is a line, it becomes oCompSeg and the second becomes CompRSeg;
            ' otherwise the roles swap.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.LineSegm Then
                oCompSeg = oCompSeg1
                CompRSeg = oCompSeg2
                ' The line is reversed when it was passed first but oCompSeg1First is False, or
                ' passed second while oCompSeg1First is True. Both Seg and LineSeg are replaced by
                ' a new LineSegment with start and end swapped.
                If oCompSeg1First = False Then
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    i = -1
                End If
            Else
                CompRSeg = oCompSeg1
                oCompSeg = oCompSeg2
                If oCompSeg1First = True Then
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    i = -1
                End If
            End If

            LineSeg = oCompSeg.LineSeg
            RadSeg = CompRSeg.RadSeg
            'Get which line segment to use for Cut Angle calculations
            Select Case oCompSeg.Orientation
                ' The line's orientation picks which settings feed GetConnectionLoc. A Head line
                ' shares this branch with the sides, but outside the PI case it falls to the SideO
                ' and SideT values.
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case eType

                        ' LapHeadThrough pairs the line's O and its O plus T, both against HeadO.
                        ' LapSideThrough does the same against HeadO plus HeadT.
                        Case ConstructionType.LapHeadThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.LeftSideO, CSettings.HeadO)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, (i * CSettings.RightSideO), CSettings.HeadO)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SideO, CSettings.HeadO)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If

                        Case ConstructionType.LapSideThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If

                        ' LapSillThrough assigns neither point, so both stay as constructed and
                        ' dHypo is their distance.
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' Exact comparison with PI. The two points are set directly to the
                            ' origin and to (T, 0), where T is the side's own T value. For a left
                            ' or right side, dHypo then equals that same T, so Acos gives 0, and
                            ' likewise HeadT for a Head segment.
                            If dJoineryAngle = PI Then
                                CLoc.X = 0.0
                                CLoc.Y = 0.0
                                If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                    Line1Loc.X = CSettings.LeftSideT
                                ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                    Line1Loc.X = CSettings.RightSideT
                                Else
                                    Line1Loc.X = CSettings.HeadT
                                End If
                                Line1Loc.Y = 0.0
                            ElseIf oCompSeg.Orientation = CSOrientation.LeftSide Then
                                ' For Miter, CLoc takes the outer pair (side O plus T with HeadO
                                ' plus HeadT) and Line1Loc the inner pair (side O with HeadO).
                                ' This is the reverse of the lap cases.
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.LeftSideO, CSettings.HeadO)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.RightSideO, CSettings.HeadO)
                            Else
                                CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SideO, CSettings.HeadO)
                            End If
                    End Select
                ' Step heads use HeadO and HeadO plus HeadT for both arguments, whatever eType is.
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.HeadO, CSettings.HeadO)
                    Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                ' A sill line with LapSideThrough, or with any type not listed, leaves both points
                ' as constructed.
                Case CSOrientation.Sill
                    Select Case eType
                        Case ConstructionType.LapHeadThrough
                            CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SillO, CSettings.HeadO)
                            Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            CLoc = GetConnectionLoc(oCompSeg, CompRSeg, i * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            Line1Loc = GetConnectionLoc(oCompSeg, CompRSeg, i * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select
            ' dHypo is the straight-line distance between the two points. For CLoc at (0, 0) and
            ' Line1Loc at (3, 4), it is 5.
            dHypo = Sqrt(Pow((CLoc.X - Line1Loc.X), 2) + Pow((CLoc.Y - Line1Loc.Y), 2))
            If dHypo > 0 Then

                ' The angle is Acos of the line's own T over dHypo: with T = 2.5 and dHypo = 5,
                ' Acos(0.5) gives PI/3, about 1.047. When T equals dHypo the result is 0, and
                ' Math.Acos returns NaN if T exceeds dHypo. An orientation not listed here keeps
                ' the joinery angle found at the top.
                Select Case oCompSeg.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        dJoineryAngle = Acos(CSettings.HeadT / dHypo)
                    Case CSOrientation.LeftSide

                        dJoineryAngle = Acos(CSettings.LeftSideT / dHypo)
                    Case CSOrientation.RightSide
                        dJoineryAngle = Acos(CSettings.RightSideT / dHypo)
                    Case CSOrientation.Sill
                        dJoineryAngle = Acos(CSettings.SillT / dHypo)
                End Select
            Else
                ' Coincident points give a zero angle rather than a division by zero.
                dJoineryAngle = 0
            End If
            'Chose which line to use as the segment base
            If oCompSeg1.StartCutAngle >= 0 Then
                ' Only the first segment receives the angle, whether it is the line or the radius
                ' segment. It goes on its end when StartCutAngle is zero or more, and on its start
                ' otherwise.
                oCompSeg1.EndCutAngle = dJoineryAngle
            Else
                oCompSeg1.StartCutAngle = dJoineryAngle
            End If

        End If

        ' Index 0 belongs to the first segment and index 1 to the second; any entry no branch set
        ' is still 0.
        Return LocOffset

    End Function

End Class
