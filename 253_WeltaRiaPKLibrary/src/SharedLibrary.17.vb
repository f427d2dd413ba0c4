' Chooses, for the point where two adjacent component segments meet, a construction style, a joint
' type and a pair of edge offsets taken from the component settings. GetOffsetSettings branches
' first on oCompSeg1's orientation, then on oCompSeg2's, then on how the joinery angle compares
' with PI/2 and PI and on whether either segment is radial or general. In most branches the
' Construction chosen from CSettings then decides which O values get their T values added.
' Offset(0) is drawn from oCompSeg1's side of the joint and Offset(1) from oCompSeg2's. A final
' pass runs only when the chosen Construction equals 5, and it recomputes both offsets through
' GetExteriorEdgeOffset and GetInteriorEdgeOffset.
Option Strict Off
Option Explicit On

Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.BusinessLayer.UnitOfMeasureConversionHelper
Imports ZALDETIA.CommonLibrary.TextLibrary
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.BusinessLayer.BusinessLayerConstants
Imports ZALDETIA.BusinessLayer.PaintPattern
Imports System.Math

''' <summary>
''' SharedLibrary
''' </summary>
Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " Component Calculations and Conversions "

    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ''' As traversing the component boundary clockwise, 
        ''' determine if the direction creates simple pocket exterior edges, or 
        ''' created interior edges as a result of a simple pocket.
#Region "Calculates Length using the old pk/1time, calculate segnew"
        ''' <summary>
        ''' Fills Construction, JointType and Offset for the joint between oCompSeg1 and oCompSeg2.
        ''' oCompSeg1First picks which end of oCompSeg1 is tested: the obtuse-cut checks read
        ''' EndCutAngleObtuse when it is True and StartCutAngleObtuse when it is False. JoineryAngle
        ''' is compared against PI/2 and PI, so it is read in radians. Construction is not cleared
        ''' on entry, so a branch that never assigns it returns the caller's value unchanged, and
        ''' that value still feeds the Case 5 check at the end.
        ''' </summary>
        Private Shared Sub GetOffsetSettings(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment,
                                             ByVal CSettings As CompSettings, ByVal oCompSeg1First As Boolean,
                                             ByRef Construction As ConstructionType, ByVal JoineryAngle As Single,
                                             ByRef JointType As ComponentJointTypes, ByRef Offset() As Single)
            ' ReDim without Preserve gives the ByRef Offset a new two-element array, indices 0 and
            ' 1, filled with zeros. Whatever array the caller passed in is replaced. Every branch
            ' below that assigns nothing therefore returns offsets of 0 and 0.
            ReDim Offset(1)
            'The angle of the joint between the two sides is returned in
            'this variable.
            Dim RoundAngle As Single = 0

            ' JointType is reset to 0 on every call. Branches that find no joint leave it at 0,
            ' and 0 matches none of the cases in the final Case 5 block, so those joints keep the
            ' offsets chosen in the table.
            JointType = 0 'Default to no joint

            'Determine angle of joint
            RoundAngle = JoineryAngle

            'If either side is unoriented, no joint drawn.
            If oCompSeg1.Orientation = 0 Or oCompSeg2.Orientation = 0 Then
                ' An orientation of 0 on either segment skips the whole orientation table. Both
                ' offsets come from SillO whichever sides meet, JointType stays 0 and Construction
                ' keeps its incoming value.
                Offset(0) = CSettings.SillO
                Offset(1) = CSettings.SillO
            Else

            ' The outer Select keys on oCompSeg1's orientation and each inner Select on
            ' oCompSeg2's, so the same two orientations in the opposite order reach a different
            ' branch with its own rules. For ctop then cleftset the sill value goes into
            ' Offset(0), while for cleftset then ctop it goes into Offset(1).
            Select Case oCompSeg1.Orientation
                Case Orientation.ctop
                    Select Case oCompSeg2.Orientation
                        ' A ctop segment followed by another ctop segment assigns nothing, so both
                        ' offsets stay 0 and JointType stays 0.
                        Case Orientation.ctop
                        Case Orientation.cleftset, Orientation.crightset
                            ' A right-angle joint, meaning EqualWithinTolerance accepts RoundAngle
                            ' as PI/2 under ThirtySecondAngle, takes the RectSill construction.
                            ' Any other angle splits on whether it is above PI/2. For example, 2.0
                            ' radians exceeds 1.5708 and takes PolyParaSill, while 1.2 radians
                            ' drops to the PolyPointSill branch.
                            If EqualWithinTolerance(RoundAngle, (PI / 2), ThirtySecondAngle) Then
                                Construction = CSettings.RectSill
                                JointType = ComponentJointTypes.SillRectSide
                                ' In this rectangular sill joint the ctop segment contributes only
                                ' SillO, set before the construction Select. Only Offset(1), the
                                ' side segment's value, varies with the construction.
                                Offset(0) = CSettings.SillO

                                ' Constructions with no Case here, such as NominalClosed, leave
                                ' Offset(1) at 0 while Offset(0) keeps SillO.
                                Select Case Construction
                                    Case ConstructionType.ActualFull
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' ActualFull takes the bare O value of whichever side
                                            ' oCompSeg2 is: LeftSideO for cleftset and RightSideO
                                            ' for anything else reaching this Case.
                                            Offset(1) = CSettings.LeftSideO
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.ActualClosed, ConstructionType.ActualExtended
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' ActualClosed and ActualExtended first add the side's
                                            ' T value to its O value. With LeftSideO 0.5 and
                                            ' LeftSideT 1.5 this gives 2.0.
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        ' When the cut on the end of oCompSeg1 chosen by
                                        ' oCompSeg1First is obtuse, the summed side value is
                                        ' replaced by the bare O value. In the example above,
                                        ' Offset(1) goes from 2.0 back to 0.5, and Offset(0) stays
                                        ' at SillO.
                                        If (oCompSeg1.StartCutAngleObtuse AndAlso Not oCompSeg1First) _
                                            OrElse (oCompSeg1.EndCutAngleObtuse AndAlso oCompSeg1First) Then
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(1) = CSettings.LeftSideO
                                            Else
                                                Offset(1) = CSettings.RightSideO
                                            End If
                                        End If
                                    Case ConstructionType.NominalFull
                                        'Split the difference in the case of NominalFull (without side thickness)
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' Under NominalFull the two sides differ. A cleftset
                                            ' oCompSeg2 gets LeftSideO plus LeftSideT, while a
                                            ' crightset one gets only RightSideO.
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                End Select

                            ElseIf RoundAngle > (PI / 2) Then
                                ' An angle above PI/2 that failed the right-angle test selects
                                ' PolyParaSill. Here the sill offset also depends on the
                                ' construction: only ActualClosed adds SillT to Offset(0), and
                                ' every other listed construction keeps SillO bare.
                                Construction = CSettings.PolyParaSill
                                JointType = ComponentJointTypes.SillEPSide
                                Select Case Construction
                                    Case ConstructionType.ActualFull
                                        Offset(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' ActualFull keeps both values bare: SillO on the ctop
                                            ' side and the side's O value on oCompSeg2.
                                            Offset(1) = CSettings.LeftSideO
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.ActualExtended
                                        ' ActualExtended sums the side's pieces but keeps the sill
                                        ' bare. For example, RightSideO 0.5 plus RightSideT 1.5
                                        ' gives Offset(1) 2.0 against an Offset(0) of SillO.
                                        Offset(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.ActualClosed
                                        ' ActualClosed is the only construction in this branch
                                        ' that sums the pieces on both segments. For example,
                                        ' SillO 0.25 plus SillT 0.75 gives Offset(0) 1.0.
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.NominalFull
                                        Offset(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' As in the rectangular case, NominalFull adds
                                            ' LeftSideT for a cleftset side but leaves a crightset
                                            ' side at RightSideO.
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                End Select
                            Else
                                ' Angles not above PI/2 that also missed the right-angle tolerance
                                ' take PolyPointSill. Every listed construction in this branch
                                ' puts SillO plus SillT into Offset(0), and only the side offset
                                ' in Offset(1) changes with the construction.
                                Construction = CSettings.PolyPointSill
                                JointType = ComponentJointTypes.SillTrapSSide
                                Select Case Construction
                                    Case ConstructionType.ActualFull
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            ' ActualFull pairs the summed sill value with the bare
                                            ' side value.
                                            Offset(1) = CSettings.LeftSideO
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.ActualExtended
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.ActualClosed
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.NominalFull
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                End Select
                            End If
                        ' cfoot and chead segments after a ctop segment assign nothing, leaving
                        ' both offsets 0 and JointType 0.
                        Case Orientation.cfoot
                        Case Orientation.chead
                        Case Orientation.cradial
                            'If sill/equal pie on radial exterior issue the sill/pie shape label.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.seggeneral And _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.seggeneral Then
                                ' A radial oCompSeg2 after a ctop segment picks PolyPointSill only
                                ' when both segments are seggeneral. Any other segment type on
                                ' either one picks RadEyeSill. The Select below then reads
                                ' whichever construction that setting holds.
                                Construction = CSettings.PolyPointSill
                                JointType = ComponentJointTypes.SillTrapSSide
                            Else
                                Construction = CSettings.RadEyeSill
                                JointType = ComponentJointTypes.SillEESide
                            End If
                            ' oCompSeg2 is radial here, so Offset(1) comes from the Head values
                            ' rather than a side. ActualFull has no Case, so that construction
                            ' leaves both offsets at 0.
                            Select Case Construction
                                Case ConstructionType.NominalClosed
                                    Offset(0) = CSettings.SillO + CSettings.SillT
                                    ' NominalClosed gives Offset(1) a bare HeadO, while
                                    ' ActualExtended and ActualClosed add HeadT. All three put
                                    ' SillO plus SillT into Offset(0).
                                    Offset(1) = CSettings.HeadO
                                Case ConstructionType.ActualExtended
                                    Offset(0) = CSettings.SillO + CSettings.SillT
                                    Offset(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.ActualClosed
                                    Offset(0) = CSettings.SillO + CSettings.SillT
                                    Offset(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.NominalFull
                                    ' Under NominalFull only a seggeneral oCompSeg1 adds HeadT to
                                    ' Offset(1); any other segment type leaves it at HeadO.
                                    ' Offset(0) is SillO plus SillT either way.
                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.seggeneral Then
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        Offset(0) = CSettings.SillO + CSettings.SillT
                                        Offset(1) = CSettings.HeadO
                                    End If
                            End Select
                        Case Else
                    End Select
                ' With a side segment first, the branches put the side value into Offset(0) and
                ' the sill or head value into Offset(1). The cleftset test now looks at oCompSeg1
                ' rather than oCompSeg2.
                Case Orientation.cleftset, Orientation.crightset
                    Select Case oCompSeg2.Orientation
                        Case Orientation.ctop
                            'Sill rect sides
                            If EqualWithinTolerance(RoundAngle, (PI / 2), ThirtySecondAngle) Then
                                ' Unlike the ctop-first rectangular branch, the sill offset is set
                                ' inside each construction case. So ActualFull here ends with
                                ' SillO plus SillT on the sill side, where the ctop-first
                                ' ActualFull keeps SillO alone.
                                Construction = CSettings.RectSill
                                JointType = ComponentJointTypes.SillRectSide
                                Select Case Construction
                                    Case ConstructionType.ActualFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                        End If
                                        Offset(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.ActualExtended
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        ' ActualExtended sums the side's pieces but leaves the
                                        ' sill at SillO.
                                        Offset(1) = CSettings.SillO
                                    Case ConstructionType.ActualClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.SillO + CSettings.SillT

                                        ' This is the same obtuse-cut test on oCompSeg1 as in the
                                        ' ctop-first branch, and here it resets both offsets. A
                                        ' cleftset side with LeftSideO 0.5, LeftSideT 1.5, SillO
                                        ' 0.25 and SillT 0.75 goes from 2.0 and 1.0 to 0.5 and
                                        ' 0.25.
                                        If (oCompSeg1.StartCutAngleObtuse AndAlso Not oCompSeg1First) _
                                            OrElse (oCompSeg1.EndCutAngleObtuse AndAlso oCompSeg1First) Then
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.SillO
                                        End If

                                    Case ConstructionType.NominalFull
                                        ' NominalFull splits on oCompSeg1. A cleftset side sums
                                        ' its own pieces and takes a bare SillO. A crightset side
                                        ' takes a bare RightSideO and a summed SillO plus SillT.
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Offset(1) = CSettings.SillO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                            Offset(1) = CSettings.SillO + CSettings.SillT
                                        End If
                                End Select
                            Else
                                ' Above PI/2 the side-first branch uses PolyParaSill, and below it
                                ' PolyPointSill. Within PolyParaSill, ActualFull and
                                ' ActualExtended both keep the side bare and differ only in
                                ' whether SillT is added to Offset(1).
                                If RoundAngle > (PI / 2) Then
                                    Construction = CSettings.PolyParaSill
                                    JointType = ComponentJointTypes.SillEPSide
                                    Select Case Construction
                                        Case ConstructionType.ActualFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.SillO + CSettings.SillT

                                        Case ConstructionType.ActualExtended
                                            ' ActualExtended keeps both values bare here. In the
                                            ' ctop-first PolyParaSill branch, by contrast, it sums
                                            ' the side's pieces.
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.SillO
                                        ' ActualClosed sums the pieces on both segments.
                                        Case ConstructionType.ActualClosed
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Offset(1) = CSettings.SillO + CSettings.SillT
                                        Case ConstructionType.NominalFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Offset(1) = CSettings.SillO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                                Offset(1) = CSettings.SillO + CSettings.SillT
                                            End If
                                    End Select

                                Else
                                    ' In PolyPointSill every listed construction puts the side's O
                                    ' plus T into Offset(0). The constructions differ only in
                                    ' whether SillT joins Offset(1): it does for ActualFull,
                                    ' ActualClosed and a crightset side under NominalFull.
                                    Construction = CSettings.PolyPointSill
                                    JointType = ComponentJointTypes.SillTrapSSide
                                    Select Case Construction
                                        Case ConstructionType.ActualFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Offset(1) = CSettings.SillO + CSettings.SillT
                                        Case ConstructionType.ActualExtended
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Offset(1) = CSettings.SillO
                                        Case ConstructionType.ActualClosed
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Offset(1) = CSettings.SillO + CSettings.SillT
                                        Case ConstructionType.NominalFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Offset(1) = CSettings.SillO
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                                Offset(1) = CSettings.SillO + CSettings.SillT
                                            End If
                                    End Select
                                End If
                            End If

                        ' Two side segments in a row, cleftset or crightset, assign nothing, so
                        ' both offsets stay 0.
                        Case Orientation.cleftset, Orientation.crightset
                        Case Orientation.cfoot
                            ' The coordinates are compared for exact equality with no tolerance.
                            ' When oCompSeg1 starts exactly at oCompSeg2's end point, Construction
                            ' is set to 0 and bare values are used. Any difference, however small,
                            ' sends the joint to the RectHead branch instead.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                             oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' Setting Construction to 0 also keeps the Case 5 pass at the end
                                ' from recomputing these offsets, and JointType stays at 0.
                                Construction = 0
                                If oCompSeg1.Orientation = Orientation.cleftset Then
                                    Offset(0) = CSettings.LeftSideO
                                Else
                                    Offset(0) = CSettings.RightSideO
                                End If
                                Offset(1) = CSettings.HeadO
                            Else
                                ' RectHead rules on a mismatched end point. NominalClosed keeps
                                ' the side bare, ActualFull and ActualClosed sum the side, and
                                ' only ActualClosed adds HeadT. NominalFull sums a cleftset side
                                ' but keeps a crightset side bare. ActualExtended has no Case and
                                ' leaves 0 and 0.
                                Construction = CSettings.RectHead
                                JointType = ComponentJointTypes.HeadRectSide
                                Select Case Construction
                                    Case ConstructionType.NominalClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                        End If
                                        Offset(1) = CSettings.HeadO
                                    Case ConstructionType.ActualFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO
                                    Case ConstructionType.ActualClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.NominalFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Offset(1) = CSettings.HeadO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                            Offset(1) = CSettings.HeadO
                                        End If
                                End Select
                            End If
                        Case Orientation.chead
                            'Rect head side with rect side
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                             oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' For a chead after a side, the end-point test works the other way
                                ' from the cfoot case: an exact match takes RectHead. Every listed
                                ' construction then sums the side's pieces into Offset(0). HeadT
                                ' joins Offset(1) for ActualFull, ActualClosed and a cleftset side
                                ' under NominalFull. ActualExtended is listed but assigns nothing.
                                Construction = CSettings.RectHead
                                JointType = ComponentJointTypes.HeadRectSide
                                Select Case Construction
                                    Case ConstructionType.NominalClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO
                                    Case ConstructionType.ActualFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.ActualClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.NominalFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            Offset(1) = CSettings.HeadO
                                        End If
                                    Case ConstructionType.ActualExtended
                                End Select
                            Else
                                ' A mismatched end point after a chead takes Construction 0 with
                                ' bare side and head values. This is the same result the cfoot
                                ' branch gives on a match.
                                Construction = 0
                                If oCompSeg1.Orientation = Orientation.cleftset Then
                                    Offset(0) = CSettings.LeftSideO
                                Else
                                    Offset(0) = CSettings.RightSideO
                                End If
                                Offset(1) = CSettings.HeadO
                            End If
                        Case Orientation.cradial
                            'If the radial is tangent to the cleft/crightset as
                            'calculated from its start point and the angle, and
                            'the the radial starts at the start point, then draw
                            'an extended eyebrow line; otherwise, draw a general
                            'trapezoid.
                            If (EqualWithinTolerance(RoundAngle, (PI / 2), ThirtySecondAngle) AndAlso _
                               oCompSeg1.Seg.SegmentType = SegmentTypes.seggeneral) And _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.seggeneral Then
                                ' Make the rect head to equal or odd rect head joint
                                Construction = CSettings.RectHead
                                ' The right-angle test in this branch also requires both segments
                                ' to be seggeneral. A right angle involving a radial segment drops
                                ' to the angle comparisons below.
                                JointType = ComponentJointTypes.HeadRectSide
                                Select Case Construction

                                    ' NominalClosed keeps both the side value and the head value
                                    ' bare.
                                    Case ConstructionType.NominalClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                        End If
                                        Offset(1) = CSettings.HeadO
                                    Case ConstructionType.ActualFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    ' ActualExtended has an empty Case, so with that construction
                                    ' both offsets stay 0.
                                    Case ConstructionType.ActualExtended
                                    Case ConstructionType.ActualClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        ' The obtuse-cut check on oCompSeg1 resets both offsets to
                                        ' bare values, with HeadO on the radial side.
                                        If (oCompSeg1.StartCutAngleObtuse AndAlso Not oCompSeg1First) _
                                           OrElse (oCompSeg1.EndCutAngleObtuse AndAlso oCompSeg1First) Then

                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.HeadO
                                        End If

                                    Case ConstructionType.NominalFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            ' NominalFull keeps the side bare and adds HeadT only
                                            ' when oCompSeg1 is cleftset.
                                            Offset(0) = CSettings.LeftSideO
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Offset(0) = CSettings.RightSideO
                                            Offset(1) = CSettings.HeadO
                                        End If
                                End Select

                            ElseIf RoundAngle > (PI / 2) Then
                                ' Above PI/2, a segradial segment on either side picks
                                ' RadExtEyeSide with JointType RadExtEyesideSide. Otherwise
                                ' PolyTrapSSide with HeadTrapSSide is used.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                   oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                    Construction = CSettings.RadExtEyeSide
                                    JointType = ComponentJointTypes.RadExtEyesideSide
                                Else
                                    Construction = CSettings.PolyTrapSSide
                                    JointType = ComponentJointTypes.HeadTrapSSide
                                End If
                                ' Construction is then reset to 0 and both offsets set to HeadO
                                ' plus HeadT in two cases: when oCompSeg1 is radial, or when
                                ' oCompSeg2 is radial and the angle passes the tolerance test
                                ' against PI. JointType keeps the value chosen just above. So a
                                ' radial oCompSeg2 at 2.0 radians still runs the Select with
                                ' RadExtEyeSide, while a radial oCompSeg1 skips it.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                (oCompSeg2.Seg.SegmentType = SegmentTypes.segradial And _
                                EqualWithinTolerance(RoundAngle, PI, ThirtySecondAngle)) Then

                                    ' Construction 0 here keeps the Case 5 pass at the end from
                                    ' touching these offsets.
                                    Construction = 0
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' These construction cases repeat those of the right-angle
                                    ' branch above. The difference is that ActualClosed has no
                                    ' obtuse-cut check here, so it always sums both sides.
                                    Select Case Construction
                                        Case ConstructionType.NominalClosed
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.HeadO
                                        Case ConstructionType.ActualFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                            End If
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.ActualExtended
                                        Case ConstructionType.ActualClosed
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.NominalFull
                                            If oCompSeg1.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.LeftSideO
                                                Offset(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                Offset(0) = CSettings.RightSideO
                                                Offset(1) = CSettings.HeadO
                                            End If
                                    End Select
                                End If
                            Else
                                ' This branch takes angles not above PI/2 that missed the first
                                ' test, including right angles where a segment is not seggeneral.
                                ' A radial segment picks RadQEyeTSide, otherwise PolyTrapTSide.
                                ' Every listed construction except the empty ActualExtended puts
                                ' the side's O plus T into Offset(0).
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                  oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                    Construction = CSettings.RadQEyeTSide
                                    JointType = ComponentJointTypes.RadQEyesideSide
                                Else
                                    Construction = CSettings.PolyTrapTSide
                                    JointType = ComponentJointTypes.HeadTrapTSide
                                End If
                                Select Case Construction
                                    Case ConstructionType.NominalClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO

                                    Case ConstructionType.ActualFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.ActualExtended
                                    Case ConstructionType.ActualClosed
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.NominalFull
                                        If oCompSeg1.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Offset(0) = CSettings.RightSideO + CSettings.RightSideT
                                            Offset(1) = CSettings.HeadO
                                        End If
                                End Select
                            End If
                        Case Else
                    End Select
                ' With a radial oCompSeg1, Offset(0) comes from the Head values, and Offset(1)
                ' from the sill or from oCompSeg2's side.
                Case Orientation.cradial
                    Select Case oCompSeg2.Orientation
                        Case Orientation.ctop
                            ' With a ctop oCompSeg2, either segment being segradial picks
                            ' RadEyeSill before any angle test. Only two non-radial segments reach
                            ' the right-angle test that chooses RectSill or PolyPointSill.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                Construction = CSettings.RadEyeSill
                                JointType = ComponentJointTypes.SillEESide
                            Else
                                If EqualWithinTolerance(RoundAngle, (PI / 2), ThirtySecondAngle) Then
                                    Construction = CSettings.RectSill
                                    JointType = ComponentJointTypes.SillRectSide
                                Else
                                    Construction = CSettings.PolyPointSill
                                    JointType = ComponentJointTypes.SillTrapSSide
                                End If
                            End If

                            ' Every listed construction puts HeadO plus HeadT into Offset(0), and
                            ' only ActualExtended leaves SillT out of Offset(1). NominalFull
                            ' reaches Case Else and leaves both offsets 0.
                            Select Case Construction
                                Case ConstructionType.NominalClosed
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.ActualFull
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.ActualExtended
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.SillO
                                Case ConstructionType.ActualClosed
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.SillO + CSettings.SillT
                                Case Else
                            End Select
                        Case Orientation.cleftset, Orientation.crightset
                            ' This is the same seggeneral-plus-right-angle test as the
                            ' side-then-radial branch with the roles swapped. Offset(0) is the
                            ' head value and Offset(1) is oCompSeg2's side.
                            If (EqualWithinTolerance(RoundAngle, (PI / 2), ThirtySecondAngle) AndAlso _
                                oCompSeg1.Seg.SegmentType = SegmentTypes.seggeneral) And _
                                oCompSeg2.Seg.SegmentType = SegmentTypes.seggeneral Then
                                ' Make the rect head to equal or odd rect head joint
                                Construction = CSettings.RectHead
                                JointType = ComponentJointTypes.HeadRectSide
                                Select Case Construction
                                    Case ConstructionType.NominalClosed
                                        ' NominalClosed pairs a bare HeadO with the summed side
                                        ' value.
                                        Offset(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    ' ActualFull keeps both the head and side values bare.
                                    Case ConstructionType.ActualFull
                                        Offset(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO
                                        Else
                                            Offset(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.ActualExtended
                                    Case ConstructionType.ActualClosed
                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        ' The obtuse-cut check reads oCompSeg1's cuts, and
                                        ' oCompSeg1 is the radial segment in this branch. When the
                                        ' check holds, both offsets return to a bare HeadO and a
                                        ' bare side value.
                                        If (oCompSeg1.StartCutAngleObtuse AndAlso Not oCompSeg1First) _
                                            OrElse (oCompSeg1.EndCutAngleObtuse AndAlso oCompSeg1First) Then

                                            Offset(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(1) = CSettings.LeftSideO
                                            Else
                                                Offset(1) = CSettings.RightSideO
                                            End If
                                        End If
                                    Case ConstructionType.NominalFull
                                        ' NominalFull keeps HeadO bare on both paths. It sums the
                                        ' side's pieces only when oCompSeg2 is crightset.
                                        If oCompSeg2.Orientation = Orientation.cleftset Then
                                            Offset(0) = CSettings.HeadO
                                            Offset(1) = CSettings.LeftSideO
                                        Else
                                            Offset(0) = CSettings.HeadO
                                            Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            Else
                                ' Above PI/2 the choice between radial and non-radial
                                ' constructions is the same as in the side-first branch.
                                If RoundAngle > (PI / 2) Then

                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                      oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                        Construction = CSettings.RadExtEyeSide
                                        JointType = ComponentJointTypes.RadExtEyesideSide
                                    Else
                                        Construction = CSettings.PolyTrapSSide
                                        JointType = ComponentJointTypes.HeadTrapSSide
                                    End If

                                    ' Unlike the side-first branch, a radial segment here always
                                    ' runs the construction Select first. The PI test after it may
                                    ' then overwrite both offsets.
                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                       oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then

                                        Select Case Construction
                                            Case ConstructionType.NominalClosed
                                                Offset(0) = CSettings.HeadO
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                            Case ConstructionType.ActualFull
                                                ' In the radial case ActualFull adds HeadT to
                                                ' Offset(0). The non-radial ActualFull below keeps
                                                ' HeadO bare.
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO
                                                Else
                                                    Offset(1) = CSettings.RightSideO
                                                End If
                                            Case ConstructionType.ActualExtended
                                            Case ConstructionType.ActualClosed
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                            Case ConstructionType.NominalFull
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                    Offset(1) = CSettings.LeftSideO
                                                Else
                                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                        End Select
                                        ' This uses the same tolerance test as the side-to-radial
                                        ' branch. Only an angle of PI within ThirtySecondAngle
                                        ' discards the Select result
                                        ' and clears Construction, while JointType keeps its
                                        ' radial value.
                                        If EqualWithinTolerance(RoundAngle, PI, ThirtySecondAngle) Then
                                            Construction = 0
                                            Offset(0) = CSettings.HeadO + CSettings.HeadT
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        End If
                                    Else
                                        ' The non-radial cases give the same offsets as the
                                        ' right-angle RectHead branch above, without its
                                        ' obtuse-cut check on ActualClosed.
                                        Select Case Construction
                                            Case ConstructionType.NominalClosed
                                                Offset(0) = CSettings.HeadO
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                            Case ConstructionType.ActualFull
                                                Offset(0) = CSettings.HeadO
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO
                                                Else
                                                    Offset(1) = CSettings.RightSideO
                                                End If
                                            Case ConstructionType.ActualExtended
                                            Case ConstructionType.ActualClosed
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                            Case ConstructionType.NominalFull
                                                If oCompSeg2.Orientation = Orientation.cleftset Then
                                                    Offset(0) = CSettings.HeadO
                                                    Offset(1) = CSettings.LeftSideO
                                                Else
                                                    Offset(0) = CSettings.HeadO
                                                    Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                        End Select
                                    End If
                                Else
                                    ' Angles not above PI/2 pick RadQEyeTSide when a segment is
                                    ' radial and PolyTrapTSide otherwise. Every listed
                                    ' construction except ActualExtended puts HeadO plus HeadT
                                    ' into Offset(0).
                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                       oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                        Construction = CSettings.RadQEyeTSide
                                        JointType = ComponentJointTypes.RadQEyesideSide
                                    Else
                                        Construction = CSettings.PolyTrapTSide
                                        JointType = ComponentJointTypes.HeadTrapTSide
                                    End If

                                    Select Case Construction
                                        Case ConstructionType.NominalClosed
                                            Offset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.ActualFull
                                            Offset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(1) = CSettings.LeftSideO
                                            Else
                                                Offset(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.ActualExtended
                                        Case ConstructionType.ActualClosed
                                            Offset(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.NominalFull
                                            If oCompSeg2.Orientation = Orientation.cleftset Then
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                Offset(1) = CSettings.LeftSideO
                                            Else
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            End If
                        Case Orientation.cfoot
                            ' A cfoot after a radial gets no construction and JointType stays 0.
                            ' Both offsets are HeadO, with HeadT added when either segment is
                            ' segradial.
                            Construction = 0
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                Offset(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Offset(0) = CSettings.HeadO
                                Offset(1) = CSettings.HeadO
                            End If
                        Case Orientation.chead
                            ' A chead after a radial gives the same result as the cfoot case just
                            ' above.
                            Construction = 0
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                Offset(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Offset(0) = CSettings.HeadO
                                Offset(1) = CSettings.HeadO
                            End If
                        Case Orientation.cradial
                            ' Only a pair of segradial segments reaches the arc-angle comparison.
                            ' A radial-with-line or line-with-line pair is handled in the Else
                            ' part.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.segradial And _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.segradial Then
                                ' The arcs count as continuous when one StartAngle equals the
                                ' other's StartAngle plus EndAngle, compared exactly in either
                                ' direction. For example, StartAngle 0.5 and EndAngle 1.0 on
                                ' oCompSeg2 match a StartAngle of 1.5 on oCompSeg1. That path sets
                                ' both offsets to HeadO plus HeadT without assigning Construction
                                ' or JointType.
                                If (oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or _
                                  oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle) Then
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Otherwise RadGothicHead applies. For the nominal
                                    ' constructions the arc centers decide whether Offset(1) gets
                                    ' HeadT: if oCompSeg1's CenterX is greater, both offsets are
                                    ' summed, otherwise Offset(1) stays HeadO. ActualFull and
                                    ' ActualExtended are not listed and leave 0 and 0.
                                    Construction = CSettings.RadGothicHead
                                    JointType = ComponentJointTypes.RadGothicSide
                                    Select Case Construction
                                        Case ConstructionType.NominalClosed, _
                                            ConstructionType.NominalFull
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                Offset(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                Offset(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.ActualClosed
                                            Offset(0) = CSettings.HeadO + CSettings.HeadT
                                            Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                ' A pair with one radial segment and one non-radial segment gets
                                ' HeadO plus HeadT on both sides, with no construction assigned.
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.segradial Or _
                                   oCompSeg2.Seg.SegmentType = SegmentTypes.segradial) Then
                                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                                    Offset(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Two line segments where either is horizontal, meaning StartY
                                    ' exactly equals EndY, take PolyClipHead. Both offsets are
                                    ' summed directly rather than through a construction Select.
                                    If (oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or _
                                       oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                        Construction = CSettings.PolyClipHead
                                        JointType = ComponentJointTypes.HeadTrapBSide
                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        ' When neither line is horizontal, PolyPointHead is used.
                                        ' For the nominal constructions the result depends on
                                        ' which segment starts further left and on oCompSeg1's
                                        ' joinery angle at the matching end.
                                        Construction = CSettings.PolyPointHead
                                        JointType = ComponentJointTypes.HeadEEBSide
                                        Select Case Construction
                                            Case ConstructionType.NominalClosed, ConstructionType.NominalFull
                                                ' When oCompSeg1 starts left of oCompSeg2, its
                                                ' JoineryEndAngle is tested. For example, StartX 1
                                                ' against 3 with JoineryEndAngle 2.0, which is at
                                                ' least PI/2, gives HeadO and HeadO plus HeadT.
                                                ' Below PI/2 both offsets are summed.
                                                If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                                    If oCompSeg1.JoineryEndAngle >= (PI / 2) Then
                                                        Offset(0) = CSettings.HeadO
                                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                                    Else
                                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                        Offset(1) = CSettings.HeadO + CSettings.HeadT
                                                    End If
                                                Else
                                                    ' When oCompSeg1 starts at or right of oCompSeg2,
                                                    ' its JoineryStartAngle decides. At least PI/2 gives
                                                    ' a bare HeadO on both sides. Below that only
                                                    ' Offset(0) gets HeadT.
                                                    If oCompSeg1.JoineryStartAngle >= (PI / 2) Then
                                                        Offset(0) = CSettings.HeadO
                                                        Offset(1) = CSettings.HeadO
                                                    Else
                                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                        Offset(1) = CSettings.HeadO
                                                    End If
                                                End If
                                            ' ActualFull and ActualExtended have empty Cases and
                                            ' leave 0 and 0. Only ActualClosed sums both offsets.
                                            Case ConstructionType.ActualFull
                                            Case ConstructionType.ActualExtended
                                            Case ConstructionType.ActualClosed
                                                Offset(0) = CSettings.HeadO + CSettings.HeadT
                                                Offset(1) = CSettings.HeadO + CSettings.HeadT
                                        End Select
                                    End If
                                End If
                            End If
                        Case Else
                    End Select
                ' A cfoot oCompSeg1 assigns values only for cleftset and cradial partners. ctop,
                ' crightset, cfoot and chead partners leave both offsets 0.
                Case Orientation.cfoot
                    Select Case oCompSeg2.Orientation
                        Case Orientation.ctop
                        Case Orientation.cleftset
                            ' An exact end-point match takes RectHead, with the head value first
                            ' and the left side second. A mismatch sets Construction to 0 with a
                            ' bare HeadO and LeftSideO.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                             oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                Construction = CSettings.RectHead
                                JointType = ComponentJointTypes.HeadRectSide
                                Select Case Construction
                                    Case ConstructionType.NominalClosed
                                        Offset(0) = CSettings.HeadO
                                        Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    ' ActualFull and NominalFull share one Case: a summed head
                                    ' value and a bare side value.
                                    Case ConstructionType.ActualFull, ConstructionType.NominalFull
                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                        Offset(1) = CSettings.LeftSideO
                                    Case ConstructionType.ActualClosed
                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                        Offset(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.ActualExtended
                                End Select
                            Else

                                Construction = 0
                                Offset(0) = CSettings.HeadO
                                Offset(1) = CSettings.LeftSideO

                            End If
                        Case Orientation.crightset
                        Case Orientation.cfoot
                        Case Orientation.chead
                        Case Orientation.cradial
                            ' A radial after a cfoot gets no construction and a bare HeadO on both
                            ' sides.
                            Construction = 0
                            Offset(0) = CSettings.HeadO
                            Offset(1) = CSettings.HeadO
                        Case Else
                    End Select
                ' A chead oCompSeg1 assigns values only for crightset and cradial partners. The
                ' end-point test runs opposite to the cfoot case, with a match giving Construction
                ' 0.
                Case Orientation.chead
                    Select Case oCompSeg2.Orientation
                        Case Orientation.ctop
                        Case Orientation.cleftset
                        Case Orientation.crightset
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                             oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                Construction = 0
                                Offset(0) = CSettings.HeadO
                                Offset(1) = CSettings.RightSideO
                            Else
                                Construction = CSettings.RectHead
                                JointType = ComponentJointTypes.HeadRectSide
                                ' ActualExtended has no Case in this Select, so with that
                                ' construction both offsets stay 0.
                                Select Case Construction
                                    Case ConstructionType.NominalClosed, ConstructionType.NominalFull
                                        Offset(0) = CSettings.HeadO
                                        Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.ActualFull
                                        Offset(0) = CSettings.HeadO
                                        Offset(1) = CSettings.RightSideO
                                    Case ConstructionType.ActualClosed
                                        Offset(0) = CSettings.HeadO + CSettings.HeadT
                                        Offset(1) = CSettings.RightSideO + CSettings.RightSideT
                                End Select
                            End If
                        Case Orientation.cfoot
                        Case Orientation.chead
                        Case Orientation.cradial
                            ' A radial after a chead matches the cfoot case: Construction 0 and a
                            ' bare HeadO on both sides.
                            Construction = 0
                            Offset(0) = CSettings.HeadO
                            Offset(1) = CSettings.HeadO
                        Case Else
                    End Select
                ' A cpoly oCompSeg1 ignores oCompSeg2's orientation. It sets Construction 0 and
                ' HeadO plus HeadT on both sides.
                Case Orientation.cpoly
                    Construction = 0
                    Offset(0) = CSettings.HeadO + CSettings.HeadT
                    Offset(1) = CSettings.HeadO + CSettings.HeadT

                ' Any other oCompSeg1 orientation assigns nothing, so the zeroed offsets and
                ' incoming Construction pass on to the final check.
                Case Else
            End Select

            End If

            ' After the table, a Construction of 5 replaces the offsets chosen above with values
            ' from GetExteriorEdgeOffset and GetInteriorEdgeOffset. Each call receives the
            ' segment, the settings, the construction and False for oCompSeg1 or True for
            ' oCompSeg2. Construction can only hold 5 through a CSettings assignment or the
            ' caller's incoming value, and every path that sets it to 0 skips this block.
            Select Case Construction
                Case 5 'ImperialPlusNominalExteriorJoinery - imperial exterior component joinery
                    ' JointType is matched by its numeric value. Any value outside 1 to 12,
                    ' including the 0 left by branches that set no joint, keeps the offsets from
                    ' the table.
                    Select Case JointType
                        Case 1, 2, 3, 4, 5, 6, 7, 8
                            ' Joint types 1 to 8 start with exterior offsets on both segments,
                            ' then may switch oCompSeg1 to its interior offset.
                            Offset(0) = GetExteriorEdgeOffset(oCompSeg1, CSettings, Construction, False)
                            Offset(1) = GetExteriorEdgeOffset(oCompSeg2, CSettings, Construction, True)
                            ' The switch happens when JoineryAngle exceeds PI/2 by more than
                            ' 0.0001, or when the end of oCompSeg1 chosen by oCompSeg1First has an
                            ' obtuse cut. For example, 1.6 minus 1.5708 is about 0.029, so
                            ' oCompSeg1 takes its interior edge. At 1.5708 itself the difference
                            ' is under 0.0001, and the exterior offsets stand unless a cut is
                            ' obtuse.
                            If JoineryAngle - (PI / 2) > 0.0001 OrElse
                                (oCompSeg1.StartCutAngleObtuse AndAlso Not oCompSeg1First) OrElse
                                (oCompSeg1.EndCutAngleObtuse AndAlso oCompSeg1First) Then
                                Offset(0) = GetInteriorEdgeOffset(oCompSeg1, CSettings, Construction, False)
                                Offset(1) = GetExteriorEdgeOffset(oCompSeg2, CSettings, Construction, True)
                                ' If the point at that same end also reports JointOpensToExterior,
                                ' oCompSeg2 switches to its interior offset too. The point read is
                                ' EndWorkEndPoint when oCompSeg1First is True and
                                ' EndWorkStartPoint when it is False. This check only runs inside
                                ' the angle-or-cut condition above.
                                If ( _
                                    (oCompSeg1.EndWorkStartPoint.JointOpensToExterior AndAlso Not oCompSeg1First) Or _
                                    (oCompSeg1.EndWorkEndPoint.JointOpensToExterior AndAlso oCompSeg1First) _
                                    ) Then
                                    Offset(0) = GetInteriorEdgeOffset(oCompSeg1, CSettings, Construction, False)
                                    Offset(1) = GetInteriorEdgeOffset(oCompSeg2, CSettings, Construction, True)
                                End If
                            End If
                        Case 11, 12
                            ' Joint types 11 and 12 pair oCompSeg1's interior offset with
                            ' oCompSeg2's exterior offset, with no angle or cut test.
                            Offset(0) = GetInteriorEdgeOffset(oCompSeg1, CSettings, Construction, False)
                            Offset(1) = GetExteriorEdgeOffset(oCompSeg2, CSettings, Construction, True)
                        Case 9, 10
                            ' Joint types 9 and 10 take exterior offsets on both segments,
                            ' whatever the angle or cuts.
                            Offset(0) = GetExteriorEdgeOffset(oCompSeg1, CSettings, Construction, False)
                            Offset(1) = GetExteriorEdgeOffset(oCompSeg2, CSettings, Construction, True)
                    End Select

            End Select
        End Sub
#End Region

    End Class

#End Region

End Class
