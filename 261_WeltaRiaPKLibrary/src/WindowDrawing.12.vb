' Works out how two adjoining window frame segments meet, given as line or arc segments, and
' returns two connection offsets as a two-element Single array. It also writes cut angles back
' onto the segments. First it finds the joint angle from the segments' joinery angles, checking
' which end of oCompSeg1 is shared. Next it uses the pair of orientations and the class of that
' angle (right, obtuse or acute) to pick a ConstructionType from CompSettings, and from that type
' the offsets. Last it sets cut angles: directly for two lines, by zeroing for two arcs, and from
' GetConnectionLoc points and Acos for a line meeting an arc.
Imports System.Math
Imports ZALDETIA.BuildingObjects
Imports ZALDETIA.CollectionClasses
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DrawingObjectsInterface
Imports ZALDETIA.Extensions
Imports WeltaRia
Imports ZALDETIA.PK2DRender
Imports ZALDETIA.Terminology
Imports ZALDETIA.TranslationInterface
Imports ZALDETIA.Utility
Imports ZALDETIA.WindowClasses

Partial Public Class WindowDrawing
    Inherits WeltaRia.PKLibrary.GeneratedScript_Drawing

#Region " Private Methods "

    ''' <summary>
    ''' Both segments are passed ByRef, and their StartCutAngle and EndCutAngle are updated as a
    ''' side effect. CSettings supplies the O and T values per part and the ConstructionType chosen
    ''' for each joint class. oCompSeg1First is read only in the mixed line/arc branch, where it
    ''' decides whether the line is walked in reverse. The returned array holds two offsets: in the
    ''' Sill/Side and Side/Head branches, element 0 comes from oCompSeg1's part settings and element
    ''' 1 from oCompSeg2's.
    ''' </summary>
    Private Function GetSettings(
                    ByRef oCompSeg1 As CompSegment,
                    ByRef oCompSeg2 As CompSegment,
                    ByRef CSettings As CompSettings,
            Optional ByVal oCompSeg1First As Boolean = True) As Single()

        ' Declared with upper bound 1, so the array has elements 0 and 1. Visual Basic starts
        ' Single elements at 0, so any orientation pair or construction type whose Case has no
        ' body returns {0, 0}. A branch that sets only one element leaves the other at 0.
        Dim sConnect(1) As Single
        ' Read again after the orientation table to choose between the miter and lap cut-angle
        ' formulas for two lines, and to choose which offsets the mixed line/arc branch passes to
        ' GetConnectionLoc. Some branches set it to Miter directly and ignore the CSettings
        ' choice.
        Dim sType As ConstructionType
        ' dAngle is first the joint angle and later, in the mixed branch, the cut angle. When both
        ' segments are arcs the block below is skipped, so dAngle keeps its default of 0. Every
        ' later "near PI/2" and "> PI/2" test then falls to the acute Else branches. dDeltaX and
        ' dDeltaY hold a point on oCompSeg2, not a difference.
        Dim dAngle, dDeltaX, dDeltaY As Double

        ' Entered whenever at least one segment is a line. It compares oCompSeg1's start point
        ' with oCompSeg2's end point to learn which joinery angle of oCompSeg1 describes this
        ' joint.
        If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then

            Dim dStartX, dStartY As Double

            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                dStartX = oCompSeg1.LineSeg.StartX
                dStartY = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc, the point used is on its circle at StartAngle + EndAngle. Example:
                ' center (0, 0), radius 10, StartAngle 0 and EndAngle PI/2 give an angle of PI/2
                ' and a point of about (0, 10).
                dAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                dStartX = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(dAngle)
                dStartY = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(dAngle)
            End If

            ' oCompSeg2 gives its line end point, or for an arc the point at its StartAngle. This
            ' is the end-to-start pairing that the tolerance test below checks.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                dDeltaX = oCompSeg2.LineSeg.EndX
                dDeltaY = oCompSeg2.LineSeg.EndY
            Else
                dAngle = oCompSeg2.RadSeg.StartAngle
                dDeltaX = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(dAngle)
                dDeltaY = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(dAngle)
            End If

            ' Both coordinates must lie strictly inside a window of plus or minus 0.03125 (1/32).
            ' Example: seg1 start (10, 5) and seg2 end (10.02, 5) match, so JoineryStartAngle is
            ' used. A gap of 0.04, or exactly 0.03125, fails the strict test and JoineryEndAngle
            ' is used.
            If ((dStartX + 0.03125 > dDeltaX) And (dStartX - 0.03125 < dDeltaX) And (dStartY + 0.03125 > dDeltaY) And
                (dStartY - 0.03125 < dDeltaY)) Then
                dAngle = oCompSeg1.JoineryStartAngle
            Else
                dAngle = oCompSeg1.JoineryEndAngle
            End If

        ElseIf ((oCompSeg1.Seg.SegmentType <> SegmentTypes.Line) AndAlso (oCompSeg2.Seg.SegmentType = SegmentTypes.Line)) Then
        End If

        ' If either segment has no orientation, the whole orientation table is skipped and both
        ' elements become SillO. sType keeps its default, and the cut-angle code further down
        ' still runs with it.
        If ((oCompSeg1.Orientation = CSOrientation.None)) Or (oCompSeg2.Orientation = CSOrientation.None) Then
            'They are all rectangular (non eye windows)
            sConnect(0) = CSettings.SillO
            sConnect(1) = CSettings.SillO
        Else

            ' The outer Select is on oCompSeg1's orientation and the inner one on oCompSeg2's.
            ' Within a pair, dAngle within 1/32 of PI/2 selects the Rect settings, dAngle above
            ' PI/2 selects the Para, TrapS or ExtEye settings, and anything else selects the
            ' Point, TrapT or QEye settings.
            Select Case oCompSeg1.Orientation
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill 'This one is just for completion
                            'NOOOOOOOO JOINERY
                        Case CSOrientation.LeftSide, CSOrientation.RightSide 'Seg2 is LeftSide
                            ' Example: dAngle 1.58 is within 0.0092 of PI/2 (about 1.5708), so the
                            ' right-angle settings apply. A dAngle of 1.7 takes the PolyParaSill
                            ' branch, and 1.2 takes the PolyPointSill branch.
                            If (((dAngle + 0.03125 > PI / 2) And (dAngle - 0.03125 < PI / 2))) Then

                                'We are at 90 degrees
                                sType = CSettings.RectSill
                                sConnect(0) = CSettings.SillO
                                ' At a right angle the sill element is always SillO, set before
                                ' this Select. The side element is its O value alone for
                                ' LapSideThrough and O plus T for LapSillThrough and Miter.
                                ' LapHeadThrough leaves element 1 at 0.
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO
                                        Else
                                            sConnect(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough, ConstructionType.Miter
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                End Select

                            ElseIf (dAngle > PI / 2) Then
                                ' Obtuse sill-to-side joint. Only Miter lengthens the sill element
                                ' to SillO + SillT; both lap types keep SillO. The side element
                                ' follows the same O versus O plus T pattern as the right-angle
                                ' case.
                                sType = CSettings.PolyParaSill
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO
                                        Else
                                            sConnect(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        sConnect(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough

                                End Select
                            Else
                                ' Acute sill-to-side joint: every listed type uses SillO + SillT
                                ' for the sill. Example: SillO 1, SillT 0.75, LeftSideO 0.5,
                                ' LeftSideT 1.5 give {1.75, 2.0} for Miter and {1.75, 0.5} for
                                ' LapSideThrough.
                                sType = CSettings.PolyPointSill
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO
                                        Else
                                            sConnect(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        sConnect(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head 'seg2 is Head
                            ' For sill meeting head the angle class is not consulted. Two lines
                            ' take PolyPointSill, and any arc takes RadEyeSill. All three listed
                            ' types use SillO + SillT for element 0.
                            If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Line) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Line)) Then
                                sType = CSettings.PolyPointSill
                            Else
                                sType = CSettings.RadEyeSill
                            End If
                            Select Case sType
                                Case ConstructionType.LapHeadThrough
                                    sConnect(0) = CSettings.SillO + CSettings.SillT
                                    sConnect(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough 'seg1 is sill, seg2 is head
                                    sConnect(0) = CSettings.SillO + CSettings.SillT
                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    sConnect(0) = CSettings.SillO + CSettings.SillT
                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                    End Select

                ' Mirror of the sill-first table with the side in element 0. LeftSide or RightSide
                ' values are chosen by oCompSeg1's orientation, and element 1 comes from the sill
                ' settings. In all three angle classes LapSillThrough uses SillO alone for the
                ' sill, while LapSideThrough and Miter use SillO + SillT.
                Case CSOrientation.LeftSide, CSOrientation.RightSide 'Seg1 is LeftSide
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill 'seg2 is sill
                            If (((dAngle + 0.03125 > PI / 2) And (dAngle - 0.03125 < PI / 2))) Then
                                sType = CSettings.RectSill
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO
                                        Else
                                            sConnect(0) = CSettings.RightSideO
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            ElseIf (dAngle > PI / 2) Then
                                sType = CSettings.PolyParaSill
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO
                                        Else
                                            sConnect(0) = CSettings.RightSideO
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            Else
                                ' Acute side-to-sill joint: all three types give the side element
                                ' its O plus T value.
                                sType = CSettings.PolyPointSill
                                Select Case sType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If

                        ' Side meeting side has no body, so the result stays {0, 0} unless the
                        ' cut-angle code below changes anything.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide 'seg2 is LeftSide

                        Case CSOrientation.LeftStepHead 'seg2 is LeftStepHead
                            ' Unlike the 1/32 tolerance used elsewhere, this compares the
                            ' endpoints for exact equality. A shared point forces a Miter with
                            ' O-only values; any other layout goes through the RectHead setting.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And
                               (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                sType = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    sConnect(0) = CSettings.LeftSideO
                                Else
                                    sConnect(0) = CSettings.RightSideO
                                End If
                                sConnect(1) = CSettings.HeadO
                            Else
                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO
                                        Else
                                            sConnect(0) = CSettings.RightSideO
                                        End If
                                        sConnect(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ' Against a RightStepHead the roles are swapped: an exact endpoint match
                        ' goes through the RectHead setting, and no match forces a Miter with
                        ' O-only values.
                        Case CSOrientation.RightStepHead 'seg1 is LeftSide, seg2 is RightStepHead
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And
                               (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            Else
                                sType = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    sConnect(0) = CSettings.LeftSideO
                                Else
                                    sConnect(0) = CSettings.RightSideO
                                End If
                                sConnect(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head 'seg2 is Head
                            ' The right-angle head branch needs both a near-PI/2 angle and two
                            ' lines. A right-angled joint that includes an arc therefore drops to
                            ' the obtuse or acute classes according to dAngle alone.
                            If (((dAngle + 0.03125 > PI / 2) And (dAngle - 0.03125 < PI / 2))) And
                               ((oCompSeg1.Seg.SegmentType = SegmentTypes.Line) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Line)) Then
                                'all angle problems go here

                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO
                                        Else
                                            sConnect(0) = CSettings.RightSideO
                                        End If
                                        sConnect(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO
                                        Else
                                            sConnect(0) = CSettings.RightSideO
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ElseIf (dAngle > PI / 2) Then
                                ' Obtuse side-to-head joint: any arc selects RadExtEyeSide, and
                                ' two lines select PolyTrapSSide. The condition below can still
                                ' override this with a Miter.
                                If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                    sType = CSettings.RadExtEyeSide
                                Else
                                    sType = CSettings.PolyTrapSSide
                                End If
                                ' The override applies when oCompSeg1 is an arc, or when oCompSeg2
                                ' is an arc and dAngle is within 1/32 of PI. In those cases the
                                ' type becomes Miter and widths are computed here. Otherwise the
                                ' Select below uses the chosen setting.
                                If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or ((oCompSeg2.Seg.SegmentType = SegmentTypes.Arc) _
                                    And ((dAngle + 0.03125 > PI) And (dAngle - 0.03125 < PI)))) Then

                                    sType = ConstructionType.Miter
                                    Dim fLeftWidth As Single 'I moved this critter in here in order to test the piercing at the sill, and for the previous round it was dimensioned early and used for the Gothic arched top. All this I didn't want to screw with at present. But plusW no longer makes it all the way to here and created a build error.

                                    If ((oCompSeg1.Orientation = CSOrientation.LeftSide) And
                                        (CSettings.LeftSideO + CSettings.LeftSideT <> 0)) Then
                                        fLeftWidth = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf ((oCompSeg1.Orientation = CSOrientation.RightSide) And
                                            (CSettings.RightSideO + CSettings.RightSideT <> 0)) Then
                                        fLeftWidth = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        ' The general SideO + SideT is used when the side-specific
                                        ' sum is zero. Example: LeftSideO 0 and LeftSideT 0 on a
                                        ' LeftSide segment fall back to SideO + SideT.
                                        fLeftWidth = CSettings.SideO + CSettings.SideT
                                    End If

                                    ' Element 1 is always the head sum, and element 0 ends up as
                                    ' the smaller of the side width and the head sum. Example: a
                                    ' head sum of 3 and width 2 give {2, 3}; a head sum of 2 and
                                    ' width 3 give {2, 2}.
                                    If (CSettings.HeadO + CSettings.HeadT > fLeftWidth) Then
                                        sConnect(0) = fLeftWidth
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    Select Case sType 'all other angle 3
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                sConnect(0) = CSettings.LeftSideO
                                            Else
                                                sConnect(0) = CSettings.RightSideO
                                            End If
                                            sConnect(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                sConnect(0) = CSettings.LeftSideO
                                            Else
                                                sConnect(0) = CSettings.RightSideO
                                            End If
                                            sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                ' Acute side-to-head joint: any arc selects RadQEyeTSide, and two
                                ' lines select PolyTrapTSide. Every listed type gives the side
                                ' element O plus T.
                                If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                    sType = CSettings.RadQEyeTSide
                                Else
                                    sType = CSettings.PolyTrapTSide
                                End If
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            sConnect(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                    End Select

                ' Head first, sill second. Any arc selects RadEyeSill whatever the angle. Then a
                ' near right angle selects RectSill, else PolyPointSill. Element 0 is always HeadO
                ' + HeadT; only LapSillThrough drops the sill element to SillO.
                Case CSOrientation.Head 'Seg1 is Head
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill 'seg2 is sill
                            If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                sType = CSettings.RadEyeSill
                            ElseIf (((dAngle + 0.03125 > PI / 2) And (dAngle - 0.03125 < PI / 2))) Then
                                sType = CSettings.RectSill
                            Else
                                sType = CSettings.PolyPointSill
                            End If
                            Select Case sType
                                Case ConstructionType.LapHeadThrough
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        Case CSOrientation.LeftSide, CSOrientation.RightSide 'Seg2 is LeftSide
                            ' Mirror of the side-to-head handling with the head in element 0. The
                            ' side element is chosen by oCompSeg2's orientation.
                            If (((dAngle + 0.03125 > PI / 2) And (dAngle - 0.03125 < PI / 2))) And
                               ((oCompSeg1.Seg.SegmentType = SegmentTypes.Line) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Line)) Then
                                'all angle problems go here
                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        sConnect(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO
                                        Else
                                            sConnect(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            ElseIf (dAngle > PI / 2) Then
                                If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                    sType = CSettings.RadExtEyeSide
                                Else
                                    sType = CSettings.PolyTrapSSide
                                End If
                                ' Inside this obtuse branch, this test matches the one that chose
                                ' RadExtEyeSide, so that setting is what the Select below sees.
                                ' Two-line joints go to the Else branch with PolyTrapSSide.
                                If (((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc))) Then 'all angle problems go here
                                    Select Case sType
                                        Case ConstructionType.LapHeadThrough
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                sConnect(1) = CSettings.LeftSideO
                                            Else
                                                sConnect(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Dim fLeftWidth As Single

                                            ' oCompSeg1 is a Head here, so in effect only
                                            ' oCompSeg2's orientation decides which side width is
                                            ' used. A zero side-specific sum falls back to SideO +
                                            ' SideT, as in the side-first branch.
                                            If (((oCompSeg1.Orientation = CSOrientation.LeftSide) Or (oCompSeg2.Orientation = CSOrientation.LeftSide)) _
                                                And (CSettings.LeftSideO + CSettings.LeftSideT <> 0)) Then
                                                fLeftWidth = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf _
                                                (((oCompSeg1.Orientation = CSOrientation.RightSide) Or (oCompSeg2.Orientation = CSOrientation.RightSide)) _
                                                 And (CSettings.RightSideO + CSettings.RightSideT <> 0)) Then
                                                fLeftWidth = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                fLeftWidth = CSettings.SideO + CSettings.SideT
                                            End If

                                            sConnect(1) = fLeftWidth
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                    ' This compares dAngle with PI exactly, with no tolerance.
                                    ' Only an exact match replaces the result from the Select with
                                    ' a Miter and the head sum in both elements.
                                    If (dAngle = PI) Then
                                        sType = ConstructionType.Miter
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    Select Case sType 'all other angle 3
                                        Case ConstructionType.LapHeadThrough
                                            sConnect(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            sConnect(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                sConnect(1) = CSettings.LeftSideO
                                            Else
                                                sConnect(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            Else
                                If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                    sType = CSettings.RadQEyeTSide
                                Else
                                    sType = CSettings.PolyTrapTSide
                                End If
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO
                                        Else
                                            sConnect(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' A head meeting either step head is always a Miter. With any arc both
                        ' elements are HeadO + HeadT; with two lines both are HeadO.
                        Case CSOrientation.LeftStepHead 'seg2 is LeftStepHead
                            sType = ConstructionType.Miter
                            If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                sConnect(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                sConnect(0) = CSettings.HeadO
                                sConnect(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.RightStepHead 'seg2 is rightstephead
                            sType = ConstructionType.Miter
                            If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                sConnect(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                sConnect(0) = CSettings.HeadO
                                sConnect(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head 'seg2 is head
                            If ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                ' Two arcs count as continuous when one's StartAngle equals the
                                ' other's StartAngle + EndAngle, compared exactly. Example: seg1
                                ' StartAngle 1.0 against seg2 StartAngle 0.5 plus EndAngle 0.5
                                ' matches, giving the head sum in both elements.
                                If ((oCompSeg1.RadSeg.StartAngle = (oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle)) Or
                                    ((oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle) = oCompSeg2.RadSeg.StartAngle)) Then
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Arcs that are not continuous use the RadGothicHead setting.
                                    ' For LapHeadThrough, element 1 drops to HeadO only when
                                    ' oCompSeg1's center X is not greater than oCompSeg2's.
                                    sType = CSettings.RadGothicHead
                                    Select Case sType
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                                sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                                sConnect(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                            sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ElseIf ((oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) Or (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc)) Then
                                sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                sConnect(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                ' A segment counts as horizontal when StartY equals EndY exactly.
                                ' If either line is horizontal, both elements get the head sum,
                                ' whatever PolyClipHead holds.
                                If ((oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY) Or (oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY)) Then
                                    sType = CSettings.PolyClipHead
                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    sType = CSettings.PolyPointHead
                                    Select Case sType
                                        Case ConstructionType.LapHeadThrough
                                            ' Which side of the peak oCompSeg1 lies on follows
                                            ' from the StartX order, and then the joinery angle at
                                            ' that end is tested against PI/2 (inclusive).
                                            ' Example: StartX 0 against 10 with JoineryEndAngle
                                            ' 1.8 (at least 1.5708) gives {HeadO, HeadO + HeadT}.
                                            If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                                If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                                    sConnect(0) = CSettings.HeadO
                                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                                Else
                                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                                End If
                                            Else
                                                If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                                    sConnect(0) = CSettings.HeadO
                                                    sConnect(1) = CSettings.HeadO
                                                Else
                                                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                                    sConnect(1) = CSettings.HeadO
                                                End If
                                            End If
                                        Case ConstructionType.Miter
                                            sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                            sConnect(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            End If
                    End Select

                ' When a LeftStepHead comes first, only LeftSide and Head have bodies. Sill,
                ' RightSide and the step heads return {0, 0} from this table.
                Case CSOrientation.LeftStepHead 'Seg1 is LeftStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill 'seg2 is sill
                            'NOOOOOOOO JOINERY
                        Case CSOrientation.LeftSide 'seg2 is LeftSide
                            ' Exact endpoint equality decides the layout here, the reverse of the
                            ' RightStepHead-first case below. A match uses the RectHead setting,
                            ' and no match is a Miter with O-only values.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        sConnect(0) = CSettings.HeadO
                                        sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        sConnect(1) = CSettings.LeftSideO
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        sConnect(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            Else
                                sType = ConstructionType.Miter
                                sConnect(0) = CSettings.HeadO
                                sConnect(1) = CSettings.LeftSideO
                            End If
                        Case CSOrientation.RightSide 'seg2 is RightSide.
                        Case CSOrientation.LeftStepHead 'seg2 is LeftStepHead
                        Case CSOrientation.RightStepHead 'seg2 is rightstephead
                        Case CSOrientation.Head 'seg2 is head
                            'NOOOOOOOO JOINERY
                            sType = ConstructionType.Miter
                            sConnect(0) = CSettings.HeadO
                            sConnect(1) = CSettings.HeadO
                    End Select

                ' When a RightStepHead comes first, only RightSide and Head have bodies. Here a
                ' matching endpoint forces the O-only Miter and a mismatch uses RectHead.
                Case CSOrientation.RightStepHead 'Seg1 is RightStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill 'seg2 is sill
                        'NOOOOOOOO JOINERY
                        Case CSOrientation.LeftSide 'seg2 is LeftSide
                        'NOOOOOOOO JOINERY
                        Case CSOrientation.RightSide 'seg2 is RightSide.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                sType = ConstructionType.Miter
                                sConnect(0) = CSettings.HeadO
                                sConnect(1) = CSettings.RightSideO
                            Else
                                sType = CSettings.RectHead
                                Select Case sType
                                    Case ConstructionType.LapHeadThrough
                                        sConnect(0) = CSettings.HeadO
                                        sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        sConnect(0) = CSettings.HeadO
                                        sConnect(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        sConnect(0) = CSettings.HeadO + CSettings.HeadT
                                        sConnect(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            End If

                        Case CSOrientation.LeftStepHead 'seg2 is LeftStepHead
                        Case CSOrientation.RightStepHead 'seg2 is rightstephead
                        Case CSOrientation.Head 'seg2 is head
                            'NOOOOOOOO JOINERY
                            sType = ConstructionType.Miter
                            sConnect(0) = CSettings.HeadO
                            sConnect(1) = CSettings.HeadO

                    End Select

                ' An OctagonHead first segment is a Miter with the head sum in both elements,
                ' whatever oCompSeg2's orientation.
                Case CSOrientation.OctagonHead
                    'Lets just play it safe... make it a miter...
                    sType = ConstructionType.Miter
                    sConnect(0) = CSettings.HeadO + CSettings.HeadT
                    sConnect(1) = CSettings.HeadO + CSettings.HeadT
            End Select

        End If

        ' For two lines the cut angles come straight from the joint angle dAngle. sType picks the
        ' formula, and the same 1/32 endpoint test as above picks which pair of ends receives it.
        If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then
            ' Miter: each piece takes half the joint angle measured from square, PI/2 - dAngle/2.
            ' Example: dAngle PI/2 gives PI/4; dAngle 2.0 gives 1.5708 - 1.0 = 0.5708.
            If sType = ConstructionType.Miter Then
                ' Check if we're piercing at the sill
                If ((oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX) And
                    (oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY) And (oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY)) Then
                    ' When seg1's start meets seg2's end, those two ends get the cut. Otherwise
                    ' seg2's start and seg1's end get it.
                    oCompSeg1.StartCutAngle = PI / 2 - dAngle / 2
                    oCompSeg2.EndCutAngle = PI / 2 - dAngle / 2
                Else
                    oCompSeg2.StartCutAngle = PI / 2 - dAngle / 2
                    oCompSeg1.EndCutAngle = PI / 2 - dAngle / 2
                End If
            Else
                ' For every non-miter type the cut is the distance of dAngle from a right angle.
                ' Example: dAngle PI/2 gives 0, and dAngle 2.0 gives 0.4292. Both pieces get the
                ' same value.
                If ((oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX) And
                    (oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY) And (oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY)) Then
                    oCompSeg1.StartCutAngle = Abs(dAngle - PI / 2)
                    oCompSeg2.EndCutAngle = Abs(dAngle - PI / 2)
                Else
                    oCompSeg2.StartCutAngle = Abs(dAngle - PI / 2)
                    oCompSeg1.EndCutAngle = Abs(dAngle - PI / 2)
                End If
            End If
        ElseIf (oCompSeg1.Seg.SegmentType = SegmentTypes.Arc) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Arc) Then
            'NOOOOOOOO JOINERY
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            ' One line and one arc. iForward stays 1 or becomes -1 and multiplies the first offset
            ' passed to each GetConnectionLoc call.
            Dim iForward As Integer = 1
            Dim lsLineSeg As LineSegment
            Dim oRadCompSeg, oLineCompSeg As CompSegment
            Dim ptTempPt_1, ptTempPt_2 As New Point
            Dim rsRadSeg As RadiusSegment

            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                oLineCompSeg = oCompSeg1
                oRadCompSeg = oCompSeg2
                ' The line is reversed when its position disagrees with oCompSeg1First. Example:
                ' the line is oCompSeg1 and oCompSeg1First is False, so it is reversed and
                ' iForward becomes -1. The line as oCompSeg2 with the flag True is reversed as
                ' well.
                If oCompSeg1First = False Then
                    'Modify variables so we are working with the reversed LineSeg
                    oLineCompSeg.Seg = New LineSegment(oLineCompSeg.LineSeg.EndX, oLineCompSeg.LineSeg.EndY, oLineCompSeg.LineSeg.StartX, oLineCompSeg.LineSeg.StartY)
                    ' LineSeg is reassigned from the new Seg so that both fields describe the same
                    ' reversed line before GetConnectionLoc reads the segment.
                    oLineCompSeg.LineSeg = CType(oLineCompSeg.Seg, LineSegment)
                    iForward = -1
                End If
            Else
                oRadCompSeg = oCompSeg1
                oLineCompSeg = oCompSeg2
                If oCompSeg1First = True Then
                    'Modify variables so we are working with the reversed LineSeg
                    oLineCompSeg.Seg = New LineSegment(oLineCompSeg.LineSeg.EndX, oLineCompSeg.LineSeg.EndY, oLineCompSeg.LineSeg.StartX, oLineCompSeg.LineSeg.StartY)
                    oLineCompSeg.LineSeg = CType(oLineCompSeg.Seg, LineSegment)
                    iForward = -1
                End If
            End If

            lsLineSeg = oLineCompSeg.LineSeg
            rsRadSeg = oRadCompSeg.RadSeg

            ' sType and the line's orientation pick which O and T values are handed to
            ' GetConnectionLoc. Only the distance between the two resulting points is used below.
            Select Case oLineCompSeg.Orientation
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case sType
                        Case ConstructionType.LapHeadThrough 'ok all these are ok but rectsill needs connect instead of settings and needs its opposite
                            If oLineCompSeg.Orientation = CSOrientation.LeftSide Then
                                ' The two calls differ only in the first offset, O against O plus
                                ' T, with the same HeadO second offset. Their separation therefore
                                ' reflects the side thickness step alone.
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.LeftSideO, CSettings.HeadO)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oLineCompSeg.Orientation = CSOrientation.RightSide Then
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.RightSideO, CSettings.HeadO)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                ' A Head line has no side-specific values, so the general SideO
                                ' and SideT are used for the first offset.
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SideO, CSettings.HeadO)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        Case ConstructionType.LapSideThrough
                            If oLineCompSeg.Orientation = CSOrientation.LeftSide Then
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oLineCompSeg.Orientation = CSOrientation.RightSide Then
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        ' LapSillThrough assigns neither point, so both keep their freshly
                        ' constructed values. If those values are equal, dDist is 0 and the cut
                        ' angle becomes 0.
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' Exact PI skips GetConnectionLoc. The points are (0, 0) and (T, 0),
                            ' so dDist equals T and Acos(T / T) gives 0. Example: RightSideT 1.5
                            ' gives dDist 1.5 and dAngle 0. A T of 0 gives dDist 0 and also ends
                            ' at 0.
                            If (dAngle = PI) Then
                                ptTempPt_1.X = 0
                                ptTempPt_1.Y = 0
                                If oLineCompSeg.Orientation = CSOrientation.LeftSide Then
                                    ptTempPt_2.X = CSettings.LeftSideT
                                ElseIf oLineCompSeg.Orientation = CSOrientation.RightSide Then
                                    ptTempPt_2.X = CSettings.RightSideT
                                Else
                                    ptTempPt_2.X = CSettings.HeadT
                                End If
                                ptTempPt_2.Y = 0
                            Else
                                ' For a Miter both offsets change together, O plus T with the head
                                ' sum for the first point and O with HeadO for the second, so the
                                ' distance mixes both thicknesses.
                                If oLineCompSeg.Orientation = CSOrientation.LeftSide Then
                                    ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.LeftSideO + CSettings.LeftSideT),
                                                                  CSettings.HeadO + CSettings.HeadT)
                                    ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.LeftSideO, CSettings.HeadO)
                                ElseIf oLineCompSeg.Orientation = CSOrientation.RightSide Then
                                    ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.RightSideO + CSettings.RightSideT),
                                                                  CSettings.HeadO + CSettings.HeadT)
                                    ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.RightSideO, CSettings.HeadO)
                                Else
                                    ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SideO + CSettings.SideT),
                                                                  CSettings.HeadO + CSettings.HeadT)
                                    ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SideO, CSettings.HeadO)
                                End If
                            End If
                    End Select
                ' Step heads use head values for both offsets, whatever sType is.
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.HeadO, CSettings.HeadO)
                    ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                ' For a sill line, LapSideThrough has no body and its points stay unassigned, as
                ' described for LapSillThrough above.
                Case CSOrientation.Sill
                    Select Case sType
                        Case ConstructionType.LapHeadThrough
                            ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SillO, CSettings.HeadO)
                            ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            ptTempPt_1 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * (CSettings.SillO + CSettings.SillT),
                                                          CSettings.HeadO + CSettings.HeadT)
                            ptTempPt_2 = GetConnectionLoc(oLineCompSeg, oRadCompSeg, iForward * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select
            ' Straight-line distance between the two connection points.
            Dim dDist As Double = Sqrt(Pow(ptTempPt_1.X - ptTempPt_2.X, 2) + Pow(ptTempPt_1.Y - ptTempPt_2.Y, 2))
            ' The cut angle is the angle whose cosine is the part thickness over that distance.
            ' Example: HeadT 1 and dDist 2 give Acos(0.5), about 1.0472. A thickness larger than
            ' dDist gives a ratio above one, for which Math.Acos returns NaN. A zero distance
            ' takes the Else branch to avoid dividing by zero.
            If dDist > 0 Then
                Select Case oLineCompSeg.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        dAngle = Acos(CSettings.HeadT / dDist)
                    Case CSOrientation.LeftSide
                        dAngle = Acos(CSettings.LeftSideT / dDist)
                    Case CSOrientation.RightSide
                        dAngle = Acos(CSettings.RightSideT / dDist)
                    Case CSOrientation.Sill
                        dAngle = Acos(CSettings.SillT / dDist)
                End Select
            Else
                dAngle = 0
            End If

            ' Only oCompSeg1 is written, whether it is the line or the arc. A non-negative
            ' StartCutAngle means the value goes into EndCutAngle; otherwise StartCutAngle
            ' receives it.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = dAngle
            Else
                oCompSeg1.StartCutAngle = dAngle
            End If
        End If

        ' The caller gets the two offsets from the return value. The cut angles reach the caller
        ' only through the ByRef segments.
        Return sConnect
    End Function

#End Region

End Class
