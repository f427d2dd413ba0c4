' Models a circular arc stored as a center point, a radius and start and end angles in radians.
' The end points, midpoint, sweep and length are always derived from those four values, never
' stored. The constructors build the arc from segments, drawing arcs, two points and a radius, or
' a start point and angles. GeneratePrime, GenerateCompSeg and GenerateSegment turn it back into
' those forms. GetRadiusLineOrientation sorts the arc into the circle quadrants it crosses, and
' GetFacing and GetBounds are driven by that result. Intersections are filtered through
' IsPointOnLine, and the state round-trips through XML in GetSerialization and LoadSerialization.
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

''' <summary>
''' The sweep is EndAngle minus StartAngle and is signed, so the same pair of angles in swapped
''' order describes the same arc traversed the other way. Most geometry here compares angles near 0
''' and 2π with small absolute tolerances such as 0.0001 and 0.001.
''' </summary>
Public Class RadiusComponent
    Inherits ASerializableADP
    Implements IComponent

#Region "Constructors"
    ''' <summary>
    ''' Leaves the fields at their declared defaults: radius and both angles -1, so the sweep is 0,
    ''' and an empty ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Only the component location is set; the geometry keeps the default values until assigned.
    ''' </summary>
    Public Sub New(ByVal NewComponentLocation As ComponentLocations)
        Me.New()
        Me.ComponentLocation = NewComponentLocation
    End Sub
    ''' <summary>
    ''' Chains through the location constructor, so CenterPoint and Radius are applied after
    ''' ComponentLocation.
    ''' </summary>
    Public Sub New(ByVal NewRadius As Double, ByVal NewCenterPoint As PointD, ByVal NewComponentLocation As ComponentLocations)
        Me.New(NewComponentLocation)
        Me.Radius = NewRadius
        Me.CenterPoint = NewCenterPoint
    End Sub

    Public Sub New(ByVal NewRadius As Double, ByVal NewCenterPoint As PointD, ByVal NewStartAngle As Double, ByVal NewEndAngle As Double, ByVal NewComponentLocation As ComponentLocations)
        Me.New(NewRadius, NewCenterPoint, NewComponentLocation)
        Me.StartAngle = NewStartAngle
        Me.EndAngle = NewEndAngle
    End Sub

    ''' <summary>
    ''' No location is passed here, so ComponentLocation keeps the enum's default value.
    ''' </summary>
    Public Sub New(ByVal NewRadius As Double, _
                   ByVal NewCenterPoint As PointD)
        Me.New()
        Me.Radius = NewRadius
        Me.CenterPoint = NewCenterPoint
    End Sub

    Public Sub New(ByVal NewRadius As Double, _
                   ByVal NewCenterPoint As PointD, _
                   ByVal NewStartAngle As Double, _
                   ByVal NewEndAngle As Double)
        Me.New(NewRadius, NewCenterPoint)
        Me.StartAngle = NewStartAngle
        Me.EndAngle = NewEndAngle
    End Sub

    ''' <summary>
    ''' With TreatEndAngleAsSweep the segment's EndAngle is read as a sweep, e.g. StartAngle 0.5 and
    ''' EndAngle 1.0 give an end angle of 1.5. GenerateCompSeg builds segments whose EndAngle holds
    ''' the sweep, while GenerateSegment stores the absolute end angle, so the flag must match the
    ''' segment's source.
    ''' </summary>
    Public Sub New(ByVal SourceRadiusSeg As RadiusSegment, ByVal TreatEndAngleAsSweep As Boolean)
        Me.New()
        Me.CenterPoint = New PointD(SourceRadiusSeg.CenterX, SourceRadiusSeg.CenterY)
        Me.Radius = SourceRadiusSeg.Radius
        Me.StartAngle = SourceRadiusSeg.StartAngle
        If TreatEndAngleAsSweep Then
            Me.EndAngle = Me.StartAngle + SourceRadiusSeg.EndAngle
        Else
            Me.EndAngle = SourceRadiusSeg.EndAngle
        End If
    End Sub

    ''' <summary>
    ''' Takes the radius from OSRadius rather than from the nested RadSeg, and rebuilds the end
    ''' angle as start plus RadiusSweepAngle. The location is mapped back from the segment's
    ''' orientation by LineComponent's helper.
    ''' </summary>
    Public Sub New(ByVal SourceCompSeg As CompSegment)
        Me.New()
        Me.CenterPoint = New PointD(SourceCompSeg.RadSeg.CenterX, SourceCompSeg.RadSeg.CenterY)
        Me.Radius = SourceCompSeg.OSRadius
        Me.StartAngle = SourceCompSeg.RadiusStartAngle
        Me.EndAngle = SourceCompSeg.RadiusStartAngle + SourceCompSeg.RadiusSweepAngle
        Me.ComponentLocation = LineComponent.GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
    End Sub

    Public Sub New(ByVal SourceDrawArc As DrawArc)
        Me.New(SourceDrawArc, False)
    End Sub

    ''' <summary>
    ''' With TreatEndAngleAsSweep, EndAngleR is read as a sweep and both angles are mirrored across
    ''' the horizontal axis (θ becomes 2π−θ), which swaps their roles. Example: StartAngleR 0.5 and
    ''' sweep 1.0 give start 2π−1.5 ≈ 4.783 and end 2π−0.5 ≈ 5.783, so the sweep stays +1.0. Without
    ''' the flag both angles are copied unchanged.
    ''' </summary>
    Public Sub New(ByVal SourceDrawArc As DrawArc, ByVal TreatEndAngleAsSweep As Boolean)
        Me.New()
        Me.CenterPoint = New PointD(SourceDrawArc.CenterX, SourceDrawArc.CenterY)
        Me.Radius = SourceDrawArc.Radius
        If TreatEndAngleAsSweep Then
            Dim t2 As Double
            t2 = SourceDrawArc.StartAngleR + SourceDrawArc.EndAngleR
            Me.StartAngle = (2 * Math.PI) - t2
            Me.EndAngle = (2 * Math.PI) - SourceDrawArc.StartAngleR
        Else

            Me.StartAngle = SourceDrawArc.StartAngleR
            Me.EndAngle = SourceDrawArc.EndAngleR
        End If
    End Sub

    ''' <summary>
    ''' Builds the arc through two points with the given radius. The center is placed on the side
    ''' reached by turning from the chord direction by the angle whose cosine is half the chord over
    ''' the radius. NegativeSweep then chooses the traversal direction of that same arc.
    ''' </summary>
    Public Sub New(ByVal StartPoint As PointD, ByVal EndPoint As PointD, ByVal SourceRadius As Double, ByVal NegativeSweep As Boolean)
        Dim TempSphereRadiusComp, TempSphereCenterComp, TempMidToCenterComp As VectorComponent
        Dim AngleBetween As Double 'in radians

        ' This call is made mainly for its side effect of setting Me.Radius before the Acos below
        ' divides by it. The center and angles it computes are all overwritten afterward.
        Me.CalculateFromStartPointEndPointRadius(StartPoint, EndPoint, SourceRadius)
        TempSphereRadiusComp = New VectorComponent
        TempSphereRadiusComp.GenerateFromStartPointEndPoint(StartPoint, EndPoint)

        ' Half the chord over the radius is the cosine of the angle between the chord and the
        ' start-to-center radius. For a chord of 2 and a radius of 2 that angle is Acos(0.5) =
        ' π/3, and a chord longer than the diameter makes Acos return NaN.
        AngleBetween = Math.Acos(TempSphereRadiusComp.Magnitude / 2 / Me.Radius)

        TempSphereCenterComp = New VectorComponent
        TempSphereCenterComp.GenerateFromMagnitudeAndDirection(SourceRadius, TempSphereRadiusComp.Direction + AngleBetween)
        Me.CenterPoint = TempSphereCenterComp.GetDestinationPoint(StartPoint)

        Me.Radius = SourceRadius

        TempMidToCenterComp = New VectorComponent
        TempMidToCenterComp.GenerateFromStartPointEndPoint(Me.CenterPoint, StartPoint)
        Me.StartAngle = TempMidToCenterComp.Direction

        TempSphereCenterComp = New VectorComponent
        TempSphereCenterComp.GenerateFromStartPointEndPoint(Me.CenterPoint, EndPoint)
        Me.EndAngle = TempSphereCenterComp.Direction
        ' A negative raw difference gets a full turn added so the sweep is positive, e.g. start
        ' 5.5 and end 0.5 become start 5.5 and end ≈ 6.783, a sweep of ≈ 1.283.
        If Me.EndAngle < Me.StartAngle Then
            Me.EndAngle = Me.EndAngle + (Math.PI * 2)
        End If
        ' Swapping the angles keeps the same arc but makes the sweep negative.
        If NegativeSweep Then
            Dim SourceAngle As Double
            SourceAngle = Me.StartAngle
            Me.StartAngle = Me.EndAngle
            Me.EndAngle = SourceAngle
        End If
    End Sub

    ''' <summary>
    ''' The center is reached by moving Radius from the start point against the start direction.
    ''' Example: start point (10,0), StartAngle 0 and radius 5 put the center at (5,0), so the start
    ''' point sits at StartAngle from it.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewStartAngle As Double, ByVal NewEndAngle As Double, ByVal NewRadius As Double)
        Dim TempVect As VectorComponent
        TempVect = New VectorComponent
        TempVect.GenerateFromMagnitudeAndDirection(NewRadius, NewStartAngle - Math.PI)
        Me.CenterPoint = TempVect.GetDestinationPoint(NewStartPoint)
        Me.Radius = NewRadius
        Me.StartAngle = NewStartAngle
        Me.EndAngle = NewEndAngle
    End Sub

    ''' <summary>
    ''' Copies the style fields and the ID as well as the geometry, so GenerateReverseLine,
    ''' GenerateInverseLine and GetTransformedComponent keep the source's identity and styling.
    ''' </summary>
    Public Sub New(ByVal SourceItem As RadiusComponent)
        Me.New()
        Me.DefaultPrimeLineWidth = SourceItem.DefaultPrimeLineWidth
        Me.DefaultPrimeColor = SourceItem.DefaultPrimeColor
        Me.DefaultPrimeLineStyle = SourceItem.DefaultPrimeLineStyle
        Me.CenterPoint = SourceItem.CenterPoint
        Me.Radius = SourceItem.Radius
        Me.StartAngle = SourceItem.StartAngle
        Me.EndAngle = SourceItem.EndAngle
        Me.ComponentLocation = SourceItem.ComponentLocation
        sID = SourceItem.sID
    End Sub


#End Region

#Region "Public Functions"
    ''' <summary>
    ''' The DrawArc stores the sweep, not the absolute end angle, in EndAngleR, and
    ''' 57.29577951308232 is 180/π to give degree copies. Width, Height and Corner describe the
    ''' square bounding the full circle.
    ''' </summary>
    Public Function GeneratePrime() As DrawArc
        Dim NewArc As DrawArc
        NewArc = New DrawArc
        NewArc.CenterX = CenterPoint.X
        NewArc.CenterY = CenterPoint.Y
        NewArc.StartAngleR = StartAngle
        NewArc.EndAngleR = EndAngle - StartAngle
        NewArc.StartAngle = NewArc.StartAngleR * 57.29577951308232
        NewArc.EndAngle = NewArc.EndAngleR * 57.29577951308232
        NewArc.Width = Radius * 2
        NewArc.Height = Radius * 2
        NewArc.CornerX = CenterPoint.X - Radius
        NewArc.CornerY = CenterPoint.Y - Radius
        NewArc.X1 = StartPoint.X
        NewArc.Y1 = StartPoint.Y
        NewArc.X2 = EndPoint.X
        NewArc.Y2 = EndPoint.Y
        NewArc.LineWidth = DefaultPrimeLineWidth
        NewArc.LineColor = DefaultPrimeColor
        NewArc.LineStyle = DefaultPrimeLineStyle
        NewArc.RectF = New PrimeHelper().GetArcWidthHeight(NewArc.CenterX, NewArc.CenterY, NewArc.Radius, NewArc.StartAngleR, NewArc.EndAngleR)
        ' The length is taken from the degree sweep, so unlike the Length property a negative
        ' sweep yields a negative value here.
        NewArc.Length = 2 * Math.PI * NewArc.Radius * (NewArc.EndAngle / 360)
        Return NewArc
    End Function

    ''' <summary>
    ''' Because the RadiusSegment is built from GeneratePrime, its EndAngle argument is the sweep.
    ''' RadiusEndAngle, by contrast, gets the absolute end angle.
    ''' </summary>
    Public Function GenerateCompSeg() As CompSegment
        Dim SourcePrime As DrawArc
        Dim RadSeg As RadiusSegment
        Dim TempCompSeg As CompSegment

        TempCompSeg = New CompSegment
        ' LeftHead and RightHead map to the corner orientations, and any location not listed
        ' becomes NonComponent.
        Select Case Me.ComponentLocation
            Case ComponentLocations.Head : TempCompSeg.Orientation = Orientation.Head
            Case ComponentLocations.LeftSide : TempCompSeg.Orientation = Orientation.LeftSide
            Case ComponentLocations.RightSide : TempCompSeg.Orientation = Orientation.RightSide
            Case ComponentLocations.Sill : TempCompSeg.Orientation = Orientation.Sill
            Case ComponentLocations.LeftHead : TempCompSeg.Orientation = Orientation.LeftCorner
            Case ComponentLocations.RightHead : TempCompSeg.Orientation = Orientation.RightCorner
            Case Else : TempCompSeg.Orientation = Orientation.NonComponent
        End Select

        SourcePrime = Me.GeneratePrime()
        RadSeg = New RadiusSegment(SourcePrime.Radius, _
                                         SourcePrime.CenterX, _
                                         SourcePrime.CenterY, _
                                         SourcePrime.StartAngleR, _
                                         SourcePrime.EndAngleR)
        TempCompSeg.Seg = RadSeg
        ' Seg and RadSeg both refer to the same RadiusSegment instance.
        TempCompSeg.RadSeg = TempCompSeg.Seg
        ' System.Drawing.Point holds integers, so the end point coordinates lose their fractional
        ' part here and in the RadiusBox below.
        TempCompSeg.StartPoint = New Point(StartPoint.X, StartPoint.Y)
        TempCompSeg.EndPoint = New Point(EndPoint.X, EndPoint.Y)
        TempCompSeg.OSRadius = Me.Radius
        TempCompSeg.RadiusStartAngle = Me.StartAngle
        TempCompSeg.RadiusEndAngle = Me.EndAngle
        TempCompSeg.RadiusBox = New RadiusBox
        TempCompSeg.RadiusBox.StartPoint = New Point(StartPoint.X, StartPoint.Y)
        TempCompSeg.RadiusBox.EndPoint = New Point(EndPoint.X, EndPoint.Y)
        Return TempCompSeg
    End Function

    ''' <summary>
    ''' A name lists, in counterclockwise order from the arc's start, the quadrants it passes
    ''' through; e.g. TL_BL_BR means the arc starts in the top-left quadrant and ends in the
    ''' bottom-right.
    ''' </summary>
    Public Enum RadiusComponentOrientations
        NotSpecified
        FullCircle
        TopHalfCircle
        LeftHalfCircle
        BottomHalfCircle
        RightHalfCircle
        TopRightQuadrantSegment
        TopLeftQuadrantSegment
        BottomLeftQuadrantSegment
        BottomRightQuadrantSegment
        TR_TL_QuadrantSegment
        TR_TL_BL_QuadrantSegment
        TR_TL_BL_BR_QuadrantSegment
        TL_BL_QuadrantSegment
        TL_BL_BR_QuadrantSegment
        TL_BL_BR_TR_QuadrantSegment
        BL_BR_QuadrantSegment
        BL_BR_TR_QuadrantSegment
        BL_BR_TR_TL_QuadrantSegment
        BR_TR_QuadrantSegment
        BR_TR_TL_QuadrantSegment
        BR_TR_TL_BL_QuadrantSegment
    End Enum

    ''' <summary>
    ''' The values run counterclockwise from angle 0: TopRight covers 0 to π/2, TopLeft π/2 to π,
    ''' BottomLeft π to 3π/2 and BottomRight 3π/2 to 2π.
    ''' </summary>
    Public Enum CircleQuadrants
        TopRight
        TopLeft
        BottomLeft
        BottomRight
    End Enum

    Public Enum ArcDirections
        NotSpecified
        Clockwise
        CounterClockwise
    End Enum

    ''' <summary>
    ''' Classifies the arc by the quadrant holding its counterclockwise-first end and the quadrant
    ''' holding its other end, reading every arc counterclockwise whatever its stored direction.
    ''' Both angles are first normalized through VectorComponent.AbsoluteDirection.
    ''' </summary>
    Public Function GetRadiusLineOrientation() As RadiusComponentOrientations
        Dim RadiusComponentOrientation As RadiusComponentOrientations
        Dim TempStartAngle, TempEndAngle As Double
        Dim TempStartQuad, TempEndQuad As CircleQuadrants
        Dim HighStartAngle, HighEndAngle As Double
        TempStartAngle = Me.StartAngle
        TempEndAngle = Me.EndAngle
        RadiusComponentOrientation = New RadiusComponentOrientations
        Dim VT As VectorComponent
        VT = New VectorComponent
        VT.GenerateFromMagnitudeAndDirection(Me.Radius, Me.StartAngle)
        TempStartAngle = VT.AbsoluteDirection
        VT.GenerateFromMagnitudeAndDirection(Me.Radius, Me.EndAngle)
        TempEndAngle = VT.AbsoluteDirection

        ' The threshold is 2π less 0.0001, so a sweep within that tolerance of a full turn, in
        ' either direction, counts as a full circle.
        If Math.Abs(Me.SweepAngle) > 6.2830853071795865 Then
            Return RadiusComponentOrientations.FullCircle
        End If

        If Me.StartAngle < Me.EndAngle Then
            ' Dividing by 2π and taking Mod 1 gives the fraction of a turn, e.g. 3π/2 gives 0.75
            ' and 5π/2 gives 0.25. A negative fraction matches none of the Select cases below and
            ' leaves the quadrant at its default, TopRight.
            HighStartAngle = (((TempStartAngle / (2 * Math.PI)) Mod 1))
            HighEndAngle = (((TempEndAngle / (2 * Math.PI)) Mod 1))

            ' A start that lies exactly on a boundary is placed in the quadrant that begins there,
            ' e.g. a fraction of 0.25 gives TopLeft.
            If (Math.Abs(HighStartAngle) < 0.0001 Or _
               Math.Abs(HighStartAngle - (2 * Math.PI)) < 0.0001) Then
                TempStartQuad = CircleQuadrants.TopRight
            ElseIf Math.Abs(HighStartAngle - 0.25) < 0.0001 Then
                TempStartQuad = CircleQuadrants.TopLeft
            ElseIf Math.Abs(HighStartAngle - 0.5) < 0.0001 Then
                TempStartQuad = CircleQuadrants.BottomLeft
            ElseIf Math.Abs(HighStartAngle - 0.75) < 0.0001 Then
                TempStartQuad = CircleQuadrants.BottomRight
            Else
                ' The cases are tried top-down, so a fraction of 0.6 first satisfies the 0.5 test
                ' and gives BottomLeft.
                Select Case HighStartAngle
                    Case Is >= (0.75 + 0.0001) : TempStartQuad = CircleQuadrants.BottomRight
                    Case Is >= (0.5 + 0.0001) : TempStartQuad = CircleQuadrants.BottomLeft
                    Case Is >= (0.25 + 0.0001) : TempStartQuad = CircleQuadrants.TopLeft
                    Case Is >= 0.0 : TempStartQuad = CircleQuadrants.TopRight
                End Select
            End If

            ' An end that lies exactly on a boundary is placed in the quadrant that finishes
            ' there, e.g. a fraction of 0.25 gives TopRight. An arc from 0 to π/2 therefore starts
            ' and ends in TopRight.
            If Math.Abs(HighEndAngle) < 0.0001 Or _
               Math.Abs(HighEndAngle - (2 * Math.PI)) < 0.0001 Then
                TempEndQuad = CircleQuadrants.BottomRight
            ElseIf Math.Abs(HighEndAngle - 0.25) < 0.0001 Then
                TempEndQuad = CircleQuadrants.TopRight
            ElseIf Math.Abs(HighEndAngle - 0.5) < 0.0001 Then
                TempEndQuad = CircleQuadrants.TopLeft
            ElseIf Math.Abs(HighEndAngle - 0.75) < 0.0001 Then
                TempEndQuad = CircleQuadrants.BottomLeft
            Else
                Select Case HighEndAngle
                    Case Is >= (0.75 + 0.0001) : TempEndQuad = CircleQuadrants.BottomRight
                    Case Is >= (0.5 + 0.0001) : TempEndQuad = CircleQuadrants.BottomLeft
                    Case Is >= (0.25 + 0.0001) : TempEndQuad = CircleQuadrants.TopLeft
                    Case Is >= 0.0 : TempEndQuad = CircleQuadrants.TopRight
                End Select
            End If
        Else
            ' For a non-positive sweep the end angle is the counterclockwise-first point, so it is
            ' classified with the start rules and the start angle with the end rules. Example:
            ' start π/2 and end 0 give TopRight for both, like the arc from 0 to π/2.
            HighStartAngle = (((TempStartAngle / (2 * Math.PI)) Mod 1))
            HighEndAngle = (((TempEndAngle / (2 * Math.PI)) Mod 1))

            If Math.Abs(HighEndAngle) < 0.0001 Or _
               Math.Abs(HighEndAngle - (2 * Math.PI)) < 0.0001 Then
                TempStartQuad = CircleQuadrants.TopRight
            ElseIf Math.Abs(HighEndAngle - 0.25) < 0.0001 Then
                TempStartQuad = CircleQuadrants.TopLeft
            ElseIf Math.Abs(HighEndAngle - 0.5) < 0.0001 Then
                TempStartQuad = CircleQuadrants.BottomLeft
            ElseIf Math.Abs(HighEndAngle - 0.75) < 0.0001 Then
                TempStartQuad = CircleQuadrants.BottomRight
            Else
                Select Case HighEndAngle
                    Case Is >= (0.75 + 0.0001) : TempStartQuad = CircleQuadrants.BottomRight
                    Case Is >= (0.5 + 0.0001) : TempStartQuad = CircleQuadrants.BottomLeft
                    Case Is >= (0.25 + 0.0001) : TempStartQuad = CircleQuadrants.TopLeft
                    Case Is >= 0.0 : TempStartQuad = CircleQuadrants.TopRight
                End Select
            End If

            If Math.Abs(HighStartAngle) < 0.0001 Or _
               Math.Abs(HighStartAngle - (2 * Math.PI)) < 0.0001 Then
                TempEndQuad = CircleQuadrants.BottomRight
            ElseIf Math.Abs(HighStartAngle - 0.25) < 0.0001 Then
                TempEndQuad = CircleQuadrants.TopRight
            ElseIf Math.Abs(HighStartAngle - 0.5) < 0.0001 Then
                TempEndQuad = CircleQuadrants.TopLeft
            ElseIf Math.Abs(HighStartAngle - 0.75) < 0.0001 Then
                TempEndQuad = CircleQuadrants.BottomLeft
            Else
                Select Case HighStartAngle
                    Case Is >= (0.75 + 0.0001) : TempEndQuad = CircleQuadrants.BottomRight
                    Case Is >= (0.5 + 0.0001) : TempEndQuad = CircleQuadrants.BottomLeft
                    Case Is >= (0.25 + 0.0001) : TempEndQuad = CircleQuadrants.TopLeft
                    Case Is >= 0.0 : TempEndQuad = CircleQuadrants.TopRight
                End Select
            End If
        End If


        ' The start quadrant and end quadrant together name the quadrants swept counterclockwise.
        ' When both are the same, the single-quadrant value is returned.
        Select Case TempStartQuad
            Case CircleQuadrants.TopRight
                Select Case TempEndQuad
                    Case CircleQuadrants.TopLeft : Return RadiusComponentOrientations.TR_TL_QuadrantSegment
                    Case CircleQuadrants.BottomLeft : Return RadiusComponentOrientations.TR_TL_BL_QuadrantSegment
                    Case CircleQuadrants.BottomRight : Return RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment
                    Case Else : Return RadiusComponentOrientations.TopRightQuadrantSegment
                End Select
            Case CircleQuadrants.TopLeft
                Select Case TempEndQuad
                    Case CircleQuadrants.TopRight : Return RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment
                    Case CircleQuadrants.BottomLeft : Return RadiusComponentOrientations.TL_BL_QuadrantSegment
                    Case CircleQuadrants.BottomRight : Return RadiusComponentOrientations.TL_BL_BR_QuadrantSegment
                    Case Else : Return RadiusComponentOrientations.TopLeftQuadrantSegment
                End Select
            Case CircleQuadrants.BottomLeft
                Select Case TempEndQuad
                    Case CircleQuadrants.TopRight : Return RadiusComponentOrientations.BL_BR_TR_QuadrantSegment
                    Case CircleQuadrants.TopLeft : Return RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment
                    Case CircleQuadrants.BottomRight : Return RadiusComponentOrientations.BL_BR_QuadrantSegment
                    Case Else : Return RadiusComponentOrientations.BottomLeftQuadrantSegment
                End Select
            Case CircleQuadrants.BottomRight
                Select Case TempEndQuad
                    Case CircleQuadrants.TopRight : Return RadiusComponentOrientations.BR_TR_QuadrantSegment
                    Case CircleQuadrants.TopLeft : Return RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
                    Case CircleQuadrants.BottomLeft : Return RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                    Case Else : Return RadiusComponentOrientations.BottomRightQuadrantSegment
                End Select

        End Select

        Return RadiusComponentOrientation
    End Function

    ''' <summary>
    ''' Arcs lying on the right side of the circle face Left, and those on the left side face Right.
    ''' Arcs through the top or bottom compare how far each end stops short of the horizontal
    ''' diameter, using the raw stored angles. FullCircle and any case not matched below return
    ''' Both.
    ''' </summary>
    Public Function GetFacing() As FacingTypes Implements IComponent.GetFacing
        Select Case Me.GetRadiusLineOrientation
            Case RadiusComponentOrientations.TopRightQuadrantSegment, _
                RadiusComponentOrientations.BottomRightQuadrantSegment
                Return FacingTypes.Left
            Case RadiusComponentOrientations.BottomLeftQuadrantSegment, _
                    RadiusComponentOrientations.TopLeftQuadrantSegment
                Return FacingTypes.Right
            Case RadiusComponentOrientations.LeftHalfCircle, _
                RadiusComponentOrientations.TL_BL_QuadrantSegment
                Return FacingTypes.Right
            Case RadiusComponentOrientations.RightHalfCircle, _
                RadiusComponentOrientations.BR_TR_QuadrantSegment
                Return FacingTypes.Left
            Case RadiusComponentOrientations.TopHalfCircle, _
                RadiusComponentOrientations.TR_TL_QuadrantSegment
                ' Example: start 0.1 and end π stop 0.1 short on the right and 0 short on the
                ' left. Since 0.1 > 0, the bulk lies left and the result is Right, as for the
                ' left-side quadrants.
                If Me.StartAngle < Me.EndAngle Then
                    If Math.Abs(Math.Abs(Me.StartAngle - 0) - Math.Abs(Me.EndAngle - Math.PI)) < 0.0001 Then
                        Return FacingTypes.Both
                    Else
                        If Math.Abs(Me.StartAngle - 0) > Math.Abs(Me.EndAngle - Math.PI) Then
                            Return FacingTypes.Right
                        Else
                            Return FacingTypes.Left
                        End If
                    End If
                ElseIf Me.StartAngle > Me.EndAngle Then
                    If Math.Abs(Math.Abs(Me.StartAngle - Math.PI) - Math.Abs(Me.EndAngle - 0)) < 0.0001 Then
                        Return FacingTypes.Both
                    Else
                        If Math.Abs(Me.StartAngle - Math.PI) > Math.Abs(Me.EndAngle - 0) Then
                            Return FacingTypes.Left
                        Else
                            Return FacingTypes.Right
                        End If
                    End If
                End If
            Case RadiusComponentOrientations.BottomHalfCircle, _
                RadiusComponentOrientations.BL_BR_QuadrantSegment
                If Me.StartAngle < Me.EndAngle Then
                    If Math.Abs(Math.Abs(Me.StartAngle - Math.PI) - Math.Abs(Me.EndAngle - (2 * Math.PI))) < 0.0001 Then
                        Return FacingTypes.Both
                    Else

                        If Math.Abs(Me.StartAngle - Math.PI) > Math.Abs(Me.EndAngle - (2 * Math.PI)) Then
                            Return FacingTypes.Left
                        Else
                            Return FacingTypes.Right
                        End If
                    End If
                ElseIf Me.StartAngle > Me.EndAngle Then
                    If Math.Abs(Math.Abs(Me.StartAngle - (2 * Math.PI)) - Math.Abs(Me.EndAngle - Math.PI)) < 0.0001 Then
                        Return FacingTypes.Both
                    Else
                        If Math.Abs(Me.StartAngle - (2 * Math.PI)) > Math.Abs(Me.EndAngle - Math.PI) Then
                            Return FacingTypes.Right
                        Else
                            Return FacingTypes.Left
                        End If
                    End If
                End If
            Case RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
                Return FacingTypes.Left
            Case RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_QuadrantSegment
                Return FacingTypes.Right
            Case RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                ' Three-quadrant arcs are decided by the start angle alone. A start exactly at π/2
                ' or 3π/2 passes neither test and falls through to Both.
                If Me.StartAngle > (Math.PI / 2) And Me.StartAngle < (3 * Math.PI / 2) Then
                    Return FacingTypes.Left
                ElseIf Me.StartAngle < (Math.PI / 2) Or Me.StartAngle > (3 * Math.PI / 2) Then
                    Return FacingTypes.Right
                End If
        End Select

        Return FacingTypes.Both
    End Function

    ''' <summary>
    ''' The start, end and center points are rotated through PointF, in Single precision, with the
    ''' angle converted to degrees for PrimeHelper.Rotate. Only the center and the new start
    ''' direction are kept. The saved sweep then rebuilds the end angle, so the radius and sweep are
    ''' unchanged.
    ''' </summary>
    Public Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double) Implements IComponent.Rotate
        Dim TempStartPoint, TempEndPoint, TempCenterPoint As PointD
        Dim SwpAgl As Double
        TempStartPoint = New PointD(Me.StartPoint.X, Me.StartPoint.Y)
        TempEndPoint = New PointD(Me.EndPoint.X, Me.EndPoint.Y)
        TempCenterPoint = New PointD(Me.CenterPoint.X, Me.CenterPoint.Y)
        SwpAgl = Me.SweepAngle
        Dim TempPivotPoint As PointF
        Dim TempPoint As PointF

        TempPivotPoint = PivotPoint.GeneratePointF
        TempPoint = TempStartPoint.GeneratePointF
        PrimeHelper.Rotate(TempPoint, Radians * (180 / Math.PI), TempPivotPoint)
        TempStartPoint = New PointD(TempPoint)
        TempPoint = TempEndPoint.GeneratePointF
        PrimeHelper.Rotate(TempPoint, Radians * (180 / Math.PI), TempPivotPoint)
        TempEndPoint = New PointD(TempPoint)
        TempPoint = TempCenterPoint.GeneratePointF
        PrimeHelper.Rotate(TempPoint, Radians * (180 / Math.PI), TempPivotPoint)
        TempCenterPoint = New PointD(TempPoint)
        Dim TComp As VectorComponent
        TComp = New VectorComponent
        TComp.GenerateFromStartPointEndPoint(TempCenterPoint, TempStartPoint)
        Me.CenterPoint = TempCenterPoint
        Me.StartAngle = TComp.Direction
        Me.EndAngle = Me.StartAngle + SwpAgl
    End Sub

    ''' <summary>
    ''' Only the center moves, by the reference-to-destination offset. The radius and angles are
    ''' kept, so the whole arc shifts with it.
    ''' </summary>
    Public Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD) Implements IComponent.Translate
        Dim Vect As VectorComponent
        Vect = New VectorComponent
        Vect.GenerateFromStartPointEndPoint(ReferencePoint, DestinationPoint)
        Me.CenterPoint = Vect.GetDestinationPoint(Me.CenterPoint)
    End Sub

    ''' <summary>
    ''' The sweep is saved first, because the StartPoint setter below changes StartAngle. The start
    ''' point is mirrored across the horizontal line through the current center before the center
    ''' moves, since the setter measures its direction from the center. The center is then mirrored
    ''' across the reference point's Y. The end angle is rebuilt with the sweep negated, because a
    ''' reflection reverses the direction of travel.
    ''' </summary>
    Public Sub FlipVertically(ByVal ReferencePoint As PointD) Implements IComponent.FlipVertically
        Dim TempSweepAngle As Double
        TempSweepAngle = Me.SweepAngle
        Me.StartPoint = New PointD(Me.StartPoint.X, Me.StartPoint.Y + ((Me.CenterPoint.Y - Me.StartPoint.Y) * 2))
        Me.CenterPoint = New PointD(Me.CenterPoint.X, Me.CenterPoint.Y + ((ReferencePoint.Y - Me.CenterPoint.Y) * 2))
        Me.EndAngle = Me.StartAngle - TempSweepAngle
    End Sub

    ''' <summary>
    ''' Same steps as FlipVertically, mirroring X instead of Y: start point across the current
    ''' center, then center across the reference point.
    ''' </summary>
    Public Sub FlipHorizontally(ByVal ReferencePoint As PointD) Implements IComponent.FlipHorizontally
        Dim TempSweepAngle As Double
        TempSweepAngle = Me.SweepAngle
        Me.StartPoint = New PointD(Me.StartPoint.X + ((Me.CenterPoint.X - Me.StartPoint.X) * 2), Me.StartPoint.Y)
        Me.CenterPoint = New PointD(Me.CenterPoint.X + ((ReferencePoint.X - Me.CenterPoint.X) * 2), Me.CenterPoint.Y)
        Me.EndAngle = Me.StartAngle - TempSweepAngle
    End Sub

    ''' <summary>
    ''' Calls the four-argument overload with InvertSegment False.
    ''' </summary>
    Public Sub CalculateFromStartPointEndPointRadius(ByVal SourceStartPoint As PointD, ByVal SourceEndPoint As PointD, ByVal SourceRadius As Double)
        Me.CalculateFromStartPointEndPointRadius(SourceStartPoint, SourceEndPoint, SourceRadius, False)
    End Sub

    ''' <summary>
    ''' Example: start (0,0), end (2,0) and radius 2 give half-chord 1, angle Acos(0.5) = π/3, and
    ''' center (1, 1.732). The start and end then sit at 240° and 300° from the center, a +60° arc
    ''' on the counterclockwise side of the chord.
    ''' </summary>
    Public Sub CalculateFromStartPointEndPointRadius(ByVal SourceStartPoint As PointD, ByVal SourceEndPoint As PointD, ByVal SourceRadius As Double, ByVal InvertSegment As Boolean)
        Me.Radius = SourceRadius
        ' Start and end within 0.001 of each other give a full circle whose center lies one radius
        ' to the left, so the start point is at angle 0.
        If (Abs(SourceStartPoint.X - SourceEndPoint.X) < 0.001) And _
           (Abs(SourceStartPoint.Y - SourceEndPoint.Y) < 0.001) Then
            Me.CenterPoint = New PointD(SourceStartPoint.X - Me.Radius, SourceStartPoint.Y)
            Me.StartAngle = 0
            Me.EndAngle = Math.PI * 2
        Else
            Dim TempSphereRadiusComp, TempSphereCenterComp, TempMidToCenterComp As VectorComponent
            Dim AngleBetween As Double 'in radians
            TempSphereRadiusComp = New VectorComponent(SourceEndPoint.X - SourceStartPoint.X, SourceEndPoint.Y - SourceStartPoint.Y)

            ' The chord length goes through MathHelpers.Round before being halved and divided by
            ' the radius to give the cosine of the chord-to-radius angle.
            AngleBetween = Math.Acos(SharedLibrary.MathHelpers.Round(TempSphereRadiusComp.Magnitude, 0.0001, 0) / 2 / Me.Radius)

            TempSphereCenterComp = New VectorComponent
            TempSphereCenterComp.GenerateFromMagnitudeAndDirection(Me.Radius, TempSphereRadiusComp.Direction + AngleBetween)
            Me.CenterPoint = TempSphereCenterComp.GetDestinationPoint(SourceStartPoint)

            Me.StartAngle = New VectorComponent(SourceStartPoint.X - Me.CenterPoint.X, SourceStartPoint.Y - Me.CenterPoint.Y).AbsoluteDirection
            Me.EndAngle = New VectorComponent(SourceEndPoint.X - Me.CenterPoint.X, SourceEndPoint.Y - Me.CenterPoint.Y).AbsoluteDirection
            TempMidToCenterComp = New VectorComponent
            TempMidToCenterComp.GenerateFromStartPointEndPoint(Me.CenterPoint, SourceStartPoint)

            ' InvertSegment adds one full turn to the end angle, after both directions have been
            ' computed.
            If InvertSegment Then
                Me.EndAngle = Me.EndAngle + (Math.PI * 2)
            End If
            ' Angles within 0.001 of 2π are snapped to 0. For example, an arc from π ending just
            ' below 2π ends up with end 0 and a sweep of −π.
            If Math.Abs(Me.StartAngle - (Math.PI * 2)) < 0.001 Then
                Me.StartAngle = 0
            End If
            If Math.Abs(Me.EndAngle - (Math.PI * 2)) < 0.001 Then
                Me.EndAngle = 0
            End If
        End If
        ' A chord longer than the diameter makes Acos return NaN, which carries into the angles.
        ' These lines reset the angles to 0 and leave the center as computed.
        If Double.IsNaN(Me.StartAngle) Then Me.StartAngle = 0
        If Double.IsNaN(Me.EndAngle) Then Me.EndAngle = 0
    End Sub

    ''' <summary>
    ''' Finds the circle through three points from the slopes of the start-to-mid and mid-to-end
    ''' chords, as the point where their perpendicular bisectors meet. Only the resulting radius is
    ''' kept, and the final center is rebuilt by CalculateFromStartPointEndPointRadius. Example:
    ''' (0,0), (1,1), (2,0) give m1 = 1, m2 = −1, xc = −4/−4 = 1 and yc = 0, so the radius is 1.
    ''' </summary>
    Public Sub CalculateFromStartPointEndPointMidPoint(ByVal SourceStartPoint As PointD, ByVal SourceEndPoint As PointD, ByVal SourceMidPoint As PointD)
        Dim xc As Single
        Dim yc As Single
        Dim d1 As Single
        Dim d2 As Single
        Dim m1 As Single
        Dim m2 As Single
        Dim TempVect As VectorComponent
        TempVect = New VectorComponent

        m1 = (SourceMidPoint.Y - SourceStartPoint.Y) / (SourceMidPoint.X - SourceStartPoint.X)
        m2 = (SourceEndPoint.Y - SourceMidPoint.Y) / (SourceEndPoint.X - SourceMidPoint.X)

        ' Equal slopes mean the three points are collinear, so the method returns without changing
        ' the component.
        If (m1 = m2) Then
            Exit Sub
        End If
        xc = m1 * m2 * (SourceStartPoint.Y - SourceEndPoint.Y) + m2 * (SourceStartPoint.X + SourceMidPoint.X) - m1 * (SourceMidPoint.X + SourceEndPoint.X)
        xc = xc / (2.0 * (m2 - m1))
        ' A horizontal first chord has no finite perpendicular slope, so the second chord's
        ' bisector gives yc instead.
        If (m1 = 0) Then
            d2 = -1.0 / m2
            yc = d2 * (2 * xc - SourceMidPoint.X - SourceEndPoint.X) / 2 + (SourceMidPoint.Y + SourceEndPoint.Y) / 2
        Else
            d1 = -1.0 / m1
            yc = d1 * (2 * xc - SourceStartPoint.X - SourceMidPoint.X) / 2 + (SourceStartPoint.Y + SourceMidPoint.Y) / 2
        End If
        TempVect.GenerateFromStartPointEndPoint(SourceStartPoint, New PointD(xc, yc))
        ' The midpoint is used only to find the radius. The side of the chord the arc ends up on
        ' is chosen by CalculateFromStartPointEndPointRadius.
        Me.CalculateFromStartPointEndPointRadius(SourceStartPoint, SourceEndPoint, TempVect.Magnitude)
    End Sub
#End Region

#Region "IComponent"

#Region "SharedFunctions"
    ''' <summary>
    ''' Splits the signed sweep into FaceCount equal steps and joins consecutive points on the
    ''' circle, so a negative sweep walks clockwise. Example: sweep π with FaceCount 4 gives chords
    ''' every π/4. FaceCount 0 gives an empty array, because the loop runs from 0 to −1.
    ''' </summary>
    Public Function ConvertToPolyLine(ByVal FaceCount As Integer) As LineComponent()
        Dim Lines As List(Of LineComponent)
        Dim Cnt As Integer
        Dim TempDelta As Double
        Lines = New List(Of LineComponent)
        TempDelta = Me.SweepAngle / FaceCount
        For Cnt = 0 To FaceCount - 1
            Lines.Add(New LineComponent(New PointD(Me.CenterPoint.X + Math.Cos(Me.StartAngle + (TempDelta * Cnt)) * Me.Radius, _
                                                  Me.CenterPoint.Y + Math.Sin(Me.StartAngle + (TempDelta * Cnt)) * Me.Radius), _
                                                  New PointD(Me.CenterPoint.X + Math.Cos(Me.StartAngle + (TempDelta * (Cnt + 1))) * Me.Radius, _
                                                  Me.CenterPoint.Y + Math.Sin(Me.StartAngle + (TempDelta * (Cnt + 1))) * Me.Radius)))
        Next
        Return Lines.ToArray
    End Function

    ''' <summary>
    ''' Approximates the arc with 64 chords and gathers the points each chord reports.
    ''' </summary>
    Public Function GetAllPoints() As List(Of PointD) Implements IComponent.GetAllPoints
        Dim TempPoints As List(Of PointD)
        Dim LineItms As LineComponent()
        Dim LineItm As LineComponent
        TempPoints = New List(Of PointD)
        LineItms = Me.ConvertToPolyLine(64)
        For Each LineItm In LineItms
            TempPoints.AddRange(LineItm.GetAllPoints)
        Next
        Return TempPoints
    End Function

    ''' <summary>
    ''' Only Line and Radius components are handled; any other type yields an empty list. Every
    ''' candidate point must pass IsPointOnLine on both this arc and the other component, so
    ''' crossings beyond the segment's ends or outside the arc's angles are dropped.
    ''' </summary>
    Public Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        Dim TempPointList As List(Of PointD)
        TempPointList = New List(Of PointD)(2)
        Select Case CompairComponent.ComponentType
            Case ComponentTypes.Line
                Dim X1 As Single
                Dim Y1 As Single 'End Point
                Dim X2 As Single
                Dim Y2 As Single 'Start Point
                Dim r As Single
                Dim dx As Single
                Dim dy As Single
                Dim dr As Double
                Dim D As Double
                Dim Drt As Single
                Dim DetByCap As Double
                Dim IntersectPoint As PointD
                ' The line's end points are shifted so the circle's center is the origin, and the
                ' arithmetic is done largely in Single precision.
                X2 = CType(CompairComponent.StartPoint.X - Me.CenterPoint.X, Single)
                Y2 = CType(CompairComponent.StartPoint.Y - Me.CenterPoint.Y, Single)
                X1 = CType(CompairComponent.EndPoint.X - Me.CenterPoint.X, Single)
                Y1 = CType(CompairComponent.EndPoint.Y - Me.CenterPoint.Y, Single)
                r = Me.Radius

                dx = X1 - X2
                dy = Y1 - Y2

                ' dr is the segment length and D is the cross product of the two shifted end
                ' points. r²·dr² − D² then decides whether the infinite line misses the circle,
                ' touches it, or crosses it twice.
                dr = Math.Sqrt((dx ^ 2) + (dy ^ 2))
                D = (X2 * Y1 - X1 * Y2)

                ' Drt is the sign of dy, with a dy of 0 counted as positive.
                Drt = 1
                If dy < 0 Then
                    Drt = -1
                End If
                DetByCap = (r ^ 2) * (dr ^ 2) - (D ^ 2)


                ' A slightly negative discriminant, above the fixed threshold of −2000 in
                ' squared-length units, is treated as a tangent.
                If DetByCap < 0 And DetByCap > -2000 Then
                    DetByCap = 0
                End If
                If DetByCap < 0 Then
                    Exit Select
                ElseIf DetByCap = 0 Then
                    IntersectPoint.X = CType(Me.CenterPoint.X + (D * dy + Drt * dx * Math.Sqrt(DetByCap)) / (dr ^ 2), Single)
                    IntersectPoint.Y = CType(Me.CenterPoint.Y + (-D * dx + Math.Abs(dy) * Math.Sqrt(DetByCap)) / (dr ^ 2), Single)
                    If Me.IsPointOnLine(IntersectPoint) AndAlso CompairComponent.IsPointOnLine(IntersectPoint) Then
                        TempPointList.Add(IntersectPoint)
                    End If
                Else
                    ' The two crossings differ only in the sign of the square-root term. Each one
                    ' is shifted back by the center before testing.
                    IntersectPoint.X = Me.CenterPoint.X + _
                        CType(((D * dy + Drt * dx * Math.Sqrt(((r ^ 2) * (dr ^ 2) - (D ^ 2)))) / (dr ^ 2)), Single)
                    IntersectPoint.Y = Me.CenterPoint.Y + _
                        CType(((-D * dx + Math.Abs(dy) * Math.Sqrt(((r ^ 2) * (dr ^ 2) - (D ^ 2)))) / (dr ^ 2)), Single)
                    If Me.IsPointOnLine(IntersectPoint) AndAlso CompairComponent.IsPointOnLine(IntersectPoint) Then
                        TempPointList.Add(IntersectPoint)
                    End If
                    IntersectPoint.X = Me.CenterPoint.X + _
                      CType(((D * dy - Drt * dx * Math.Sqrt(((r ^ 2) * (dr ^ 2) - (D ^ 2)))) / (dr ^ 2)), Single)
                    IntersectPoint.Y = Me.CenterPoint.Y + _
                        CType(((-D * dx - Math.Abs(dy) * Math.Sqrt(((r ^ 2) * (dr ^ 2) - (D ^ 2)))) / (dr ^ 2)), Single)
                    If Me.IsPointOnLine(IntersectPoint) AndAlso CompairComponent.IsPointOnLine(IntersectPoint) Then
                        TempPointList.Add(IntersectPoint)
                    End If
                End If

            Case ComponentTypes.Radius
                Dim CenterPoint1, CenterPoint2 As PointD
                Dim rt1, rt2 As Double
                Dim DeltaX, DeltaY As Double
                Dim Distance As Double
                CenterPoint1 = Me.CenterPoint
                ' A component reporting ComponentTypes.Radius must be a RadiusComponent, or this
                ' cast throws.
                CenterPoint2 = CType(CompairComponent, RadiusComponent).CenterPoint
                rt1 = Me.Radius
                rt2 = CType(CompairComponent, RadiusComponent).Radius
                DeltaX = CenterPoint2.X - CenterPoint1.X
                DeltaY = CenterPoint2.Y - CenterPoint1.Y
                Distance = Math.Sqrt(DeltaY ^ 2 + DeltaX ^ 2)
                ' Centers farther apart than the sum of the radii, or closer than their
                ' difference, beyond a 0.001 tolerance, give no intersection.
                If Distance > rt1 + rt2 + 0.001 Then

                    Exit Select
                End If
                If Distance < Math.Abs(rt1 - rt2) - 0.001 Then
                    Exit Select
                End If
                Dim angleA As Double
                ' angleA holds the distance along the line of centers from the first center to the
                ' common chord. Example: centers (0,0) and (2,0) with both radii 2 give angleA =
                ' (4 − 4 + 4) / 4 = 1.
                angleA = (rt1 ^ 2 - rt2 ^ 2 + Distance ^ 2) / (2 * Distance)
                ' Circles that touch externally or internally within 0.001 meet at a single point
                ' on the line of centers.
                If Math.Abs(Distance - (rt1 + rt2)) < 0.001 OrElse _
                   Math.Abs(Distance - (Math.Abs(rt1 - rt2))) < 0.001 Then
                    Dim PX, PY As Double
                    Dim IntersectPoint As PointD

                    PX = CenterPoint1.X + (DeltaX * angleA / Distance)
                    PY = CenterPoint1.Y + (DeltaY * angleA / Distance)
                    IntersectPoint = New PointD(PX, PY)
                    If Me.IsPointOnLine(IntersectPoint) AndAlso CompairComponent.IsPointOnLine(IntersectPoint) Then
                        TempPointList.Add(IntersectPoint)
                    End If
                Else
                    Dim PTmpX, PTmpY As Double
                    Dim OH, PX, PY As Double
                    Dim IntersectPoint1, IntersectPoint2 As PointD
                    PTmpX = CenterPoint1.X + (DeltaX * angleA / Distance)
                    PTmpY = CenterPoint1.Y + (DeltaY * angleA / Distance)

                    ' OH is half the common chord. Continuing the example, √(4 − 1) ≈ 1.732 gives
                    ' candidates (1, ±1.732), offset perpendicular to the line of centers.
                    OH = Math.Sqrt(rt1 ^ 2 - angleA ^ 2)
                    PX = (-DeltaY) * (OH / Distance)
                    PY = DeltaX * (OH / Distance)
                    IntersectPoint1 = New PointD(PTmpX + PX, PTmpY + PY)
                    IntersectPoint2 = New PointD(PTmpX - PX, PTmpY - PY)
                    If Me.IsPointOnLine(IntersectPoint1) AndAlso CompairComponent.IsPointOnLine(IntersectPoint1) Then
                        TempPointList.Add(IntersectPoint1)
                    End If
                    If Me.IsPointOnLine(IntersectPoint2) AndAlso CompairComponent.IsPointOnLine(IntersectPoint2) Then
                        TempPointList.Add(IntersectPoint2)
                    End If
                End If
        End Select

        Return TempPointList
    End Function

    ''' <summary>
    ''' Concatenates the results for each component in order. A point shared with several components
    ''' appears once per component, and an empty array gives an empty list.
    ''' </summary>
    Public Function GetIntersectionPoints(ByVal CompairComponents() As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        Dim TempPointList As List(Of PointD)
        TempPointList = New List(Of PointD)(2 * CompairComponents.Length)
        For Each CompItem As IComponent In CompairComponents
            TempPointList.AddRange(Me.GetIntersectionPoints(CompItem))
        Next
        Return TempPointList
    End Function

    ''' <summary>
    ''' A point is on the arc when its distance from the center is within 0.001 of the radius and
    ''' its direction falls within the arc's angular range.
    ''' </summary>
    Public Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean Implements IComponent.IsPointOnLine
        Dim DestinationVect, StartVect, EndVect As VectorComponent

        DestinationVect = New VectorComponent
        StartVect = New VectorComponent
        EndVect = New VectorComponent
        DestinationVect.GenerateFromStartPointEndPoint(Me.CenterPoint, SourcePoint)
        StartVect.GenerateFromMagnitudeAndDirection(Me.Radius, Me.StartAngle)
        EndVect.GenerateFromMagnitudeAndDirection(Me.Radius, Me.EndAngle)
        If Math.Abs(Me.Radius - DestinationVect.Magnitude) < 0.001 Then

            Dim bIsHyperExtended As Boolean = False

            ' Directions at the 0/2π seam are matched to whichever form the arc's start or end
            ' uses, so a point at angle 0 is compared as 2π when the arc starts or ends at 2π, and
            ' vice versa.
            If DestinationVect.Direction < 0.0001 Then
                If Math.Abs(StartVect.Direction - (2 * Math.PI)) < 0.0001 _
                    Or Math.Abs(EndVect.Direction - (2 * Math.PI)) < 0.0001 Then

                    DestinationVect.Direction = 2 * Math.PI
                End If
            ElseIf (Math.Abs(DestinationVect.Direction - (2 * Math.PI)) < 0.0001) _
                    AndAlso (StartVect.Direction < 0.0001 Or EndVect.Direction < 0.0001) Then
                DestinationVect.Direction = 0
            End If

            bIsHyperExtended = Me.IsHyperExtended
            ' An arc crossing the seam is tested with an either/or rule: a point counts if it lies
            ' past the start or short of the end. Example, positive sweep with start direction 6.1
            ' and end direction 0.2: a point at 0.1 passes, and one at 3.0 fails both tests.
            If bIsHyperExtended Then
                If Me.SweepAngle > 0 Then
                    If DestinationVect.Direction < StartVect.Direction - 0.0001 Then
                        If DestinationVect.Direction < (EndVect.Direction + 0.0001) Then
                            Return True
                        End If
                    ElseIf DestinationVect.Direction > (StartVect.Direction - 0.0001) Then
                        Return True
                    End If
                Else
                    If DestinationVect.Direction > (StartVect.Direction + 0.0001) Then
                        If DestinationVect.Direction > (EndVect.Direction - 0.0001) Then
                            Return True
                        End If
                    ElseIf DestinationVect.Direction < (StartVect.Direction + 0.0001) Then
                        Return True
                    End If
                End If
            Else
                ' An arc not crossing the seam must hold the point between the start and end
                ' directions inclusive, with 0.0001 slack, and the comparison order is reversed
                ' for a negative sweep.
                If Me.SweepAngle > 0 Then
                    If DestinationVect.Direction >= (StartVect.Direction - 0.0001) Then
                        If DestinationVect.Direction <= (EndVect.Direction + 0.0001) Then
                            Return True
                        End If
                    End If
                Else
                    If DestinationVect.Direction <= (StartVect.Direction + 0.0001) Then
                        If DestinationVect.Direction >= (EndVect.Direction - 0.0001) Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If

        Return False
    End Function


    ''' <summary>
    ''' Converts GetBounds to a RectangleF at the Left/Top corner. Its height is Bottom minus Top of
    ''' the BoundsD, in Single precision.
    ''' </summary>
    Public Function GetRadiusBox() As System.Drawing.RectangleF
        Dim TempBounds As BoundsD
        Dim TempRadiusBox As RectangleF
        TempBounds = Me.GetBounds
        TempRadiusBox = New RectangleF(CType(TempBounds.Left, Single), CType(TempBounds.Top, Single), CType(TempBounds.Right - TempBounds.Left, Single), CType(-(TempBounds.Top - TempBounds.Bottom), Single))
        Return TempRadiusBox
    End Function

    ''' <summary>
    ''' Each side of the box is the circle's extreme (center ± radius) when the arc passes that
    ''' extreme, and otherwise the further of the two end points. Example: an arc classed TR_TL
    ''' passes π/2, so its upper bound is the center's Y plus the radius, while its left and right
    ''' bounds come from its end points.
    ''' </summary>
    Public Function GetBounds() As BoundsD
        Dim LineOrientation As RadiusComponentOrientations
        Dim LeftBound, RightBound, UpperBound, LowerBound As Double
        LineOrientation = Me.GetRadiusLineOrientation
        Select Case LineOrientation
            ' These classes all sweep through angle 0, where the circle reaches its rightmost X.
            Case RadiusComponentOrientations.FullCircle, _
                RadiusComponentOrientations.RightHalfCircle, _
                RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                RightBound = Me.CenterPoint.X + Me.Radius

            Case Else
                If Me.StartPoint.X > Me.EndPoint.X Then
                    RightBound = Me.StartPoint.X
                Else
                    RightBound = Me.EndPoint.X
                End If

        End Select

        Select Case LineOrientation
            ' These classes all sweep through angle π, the leftmost X.
            Case RadiusComponentOrientations.FullCircle, _
                RadiusComponentOrientations.LeftHalfCircle, _
                RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, _
                RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                LeftBound = Me.CenterPoint.X - Me.Radius

            Case Else
                If Me.StartPoint.X < Me.EndPoint.X Then
                    LeftBound = Me.StartPoint.X
                Else
                    LeftBound = Me.EndPoint.X
                End If

        End Select

        Select Case LineOrientation
            ' These classes all sweep through π/2, the highest Y.
            Case RadiusComponentOrientations.FullCircle, _
                RadiusComponentOrientations.TopHalfCircle, _
                RadiusComponentOrientations.TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, _
                RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_QuadrantSegment, _
                RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                UpperBound = Me.CenterPoint.Y + Me.Radius

            Case Else
                If Me.StartPoint.Y > Me.EndPoint.Y Then
                    UpperBound = Me.StartPoint.Y
                Else
                    UpperBound = Me.EndPoint.Y
                End If

        End Select

        Select Case LineOrientation

            ' These classes all sweep through 3π/2, the lowest Y.
            Case RadiusComponentOrientations.FullCircle, _
                RadiusComponentOrientations.BottomHalfCircle, _
                RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, _
                RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment
                LowerBound = Me.CenterPoint.Y - Me.Radius

            Case Else
                If Me.StartPoint.Y < Me.EndPoint.Y Then
                    LowerBound = Me.StartPoint.Y
                Else
                    LowerBound = Me.EndPoint.Y
                End If

        End Select

        Return New BoundsD(LeftBound, RightBound, UpperBound, LowerBound)
    End Function

    ''' <summary>
    ''' True when the angle range straddles 0 or 2π in either direction. Example: start 5.5 and end
    ''' 7.0 meet the third test, and start 0 with end −1 meets the first. Start 0 with end exactly
    ''' 2π meets none of the tests, so a plain full turn is not counted.
    ''' </summary>
    Public ReadOnly Property IsHyperExtended() As Boolean
        Get
            If ((Me.StartAngle >= 0) And (Me.EndAngle < 0)) _
                Or _
              ((Me.StartAngle >= Math.PI * 2) And (Me.EndAngle < Math.PI * 2)) Then
                Return True
            ElseIf ((Me.StartAngle <= Math.PI * 2) And (Me.EndAngle > Math.PI * 2)) _
                Or _
               ((Me.StartAngle < 0) And (Me.EndAngle >= 0)) Then
                Return True
            End If

            Return False

        End Get
    End Property

    ''' <summary>
    ''' Calls the two-argument overload with FlipMatrix False.
    ''' </summary>
    Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix) As IComponent Implements IComponent.GetTransformedComponent
        Return GetTransformedComponent(ConversionMatrix, False)
    End Function
    ''' <summary>
    ''' Works on a copy, so the ID, styles and location carry over. The center and start point are
    ''' transformed with the GDI+ matrix in Single precision, and the new start angle comes from the
    ''' transformed center-to-start direction. The end angle is the start plus the original sweep,
    ''' or minus it when FlipMatrix is set, since a mirroring matrix reverses the direction of
    ''' travel. The radius is copied unchanged.
    ''' </summary>
    Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix, ByVal FlipMatrix As Boolean) As IComponent Implements IComponent.GetTransformedComponent
        Dim TempLine As RadiusComponent
        Dim PointArray() As PointF
        Dim TempVect1, TempVect2 As VectorComponent
        Dim TempNewStartAngle, TempNewEndAngle As Double
        TempLine = New RadiusComponent(Me)
        PointArray = New PointF(3) {New PointF(CType(CenterPoint.X, Single), CType(CenterPoint.Y, Single)), _
                                    New PointF(CType(StartPoint.X, Single), CType(StartPoint.Y, Single)), _
                                    New PointF(CType(EndPoint.X, Single), CType(EndPoint.Y, Single)), _
                                    New PointF(CType(MidPoint.X, Single), CType(MidPoint.Y, Single))}
        TempVect1 = New VectorComponent
        TempVect2 = New VectorComponent
        TempNewEndAngle = Double.NaN
        TempNewStartAngle = Double.NaN
        ConversionMatrix.TransformPoints(PointArray)

        TempLine.CenterPoint = New PointD(PointArray(0))
        TempVect1.GenerateFromStartPointEndPoint(TempLine.CenterPoint, New PointD(PointArray(1)))
        TempVect2.GenerateFromStartPointEndPoint(TempLine.CenterPoint, New PointD(PointArray(2)))
        TempNewStartAngle = TempVect1.Direction
        TempNewEndAngle = TempVect2.Direction
        ' If the original arc touched 2π, a transformed angle that lands near 0 is restored to 2π.
        ' Only the start is checked first, and the end only if the start did not match.
        If (Math.Abs(Me.StartAngle - (Math.PI * 2)) < 0.0001) Or _
           (Math.Abs(Me.EndAngle - (Math.PI * 2)) < 0.0001) Then
            If Math.Abs(TempNewStartAngle) < 0.0001 Then
                TempNewStartAngle = Math.PI * 2
            ElseIf Math.Abs(TempNewEndAngle) < 0.0001 Then
                TempNewEndAngle = Math.PI * 2
            End If
        End If
        TempLine.StartAngle = TempNewStartAngle
        If FlipMatrix Then
            TempLine.EndAngle = TempNewStartAngle - SweepAngle
        Else
            TempLine.EndAngle = TempNewStartAngle + SweepAngle
        End If
        Return TempLine

    End Function

    ''' <summary>
    ''' Returns a line of length Magnitude starting at the arc's midpoint. For a positive sweep it
    ''' points opposite the mid angle, back toward the center; for a zero or negative sweep it
    ''' points along the mid angle, away from the center.
    ''' </summary>
    Public Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent Implements IComponent.GetPerpendicularNormalComponent
        Dim TempVect As VectorComponent

        If Me.SweepAngle > 0 Then
            TempVect = New VectorComponent
            TempVect.GenerateFromMagnitudeAndDirection(Magnitude, Me.MidAngle + (Math.PI))
            Return New LineComponent(MidPoint, TempVect.GetDestinationPoint(MidPoint))
        Else
            TempVect = New VectorComponent
            TempVect.GenerateFromMagnitudeAndDirection(Magnitude, Me.MidAngle)
            Return New LineComponent(MidPoint, TempVect.GetDestinationPoint(MidPoint))
        End If
    End Function
#End Region

    Public Property ID() As String Implements IComponent.ID
        Get
            Return sID
        End Get
        Set(ByVal value As String)
            sID = value
        End Set
    End Property

    Public Property CenterPoint() As PointD
        Get
            Return oCenterPoint
        End Get
        Set(ByVal value As PointD)
            oCenterPoint = value
        End Set
    End Property
    ''' <summary>
    ''' Values pass through MathHelpers.FixAproximationError, but LoadSerialization writes dRadius
    ''' directly and skips this step.
    ''' </summary>
    Public Property Radius() As Double
        Get
            Return dRadius
        End Get
        Set(ByVal NewValue As Double)
            dRadius = SharedLibrary.MathHelpers.FixAproximationError(NewValue)
        End Set
    End Property


    ''' <summary>
    ''' The 2π terms cancel, leaving radius × |sweep|; e.g. radius 2 with sweep −π/2 gives π.
    ''' </summary>
    Public ReadOnly Property Length() As Double Implements IComponent.Length
        Get
            Return 2 * Math.PI * Me.Radius * (Math.Abs(Me.SweepAngle) / (2 * Math.PI))
        End Get
    End Property

    Public ReadOnly Property RadiusDirection() As ArcDirections
        Get
            ' A positive sweep is reported as CounterClockwise, and a zero sweep gives NotSpecified.
            If Me.SweepAngle > 0 Then
                Return ArcDirections.CounterClockwise
            ElseIf Me.SweepAngle < 0 Then
                Return ArcDirections.Clockwise
            End If
            Return ArcDirections.NotSpecified
        End Get
    End Property

    ''' <summary>
    ''' Lies halfway along the signed sweep, so it follows the arc's direction; e.g. start 0 and
    ''' sweep π/2 give the point at π/4.
    ''' </summary>
    Public ReadOnly Property MidPoint() As PointD Implements IComponent.MidPoint
        Get
            Dim NewVector As VectorComponent
            NewVector = New VectorComponent
            NewVector.GenerateFromMagnitudeAndDirection(Me.Radius, Me.StartAngle + (Me.SweepAngle / 2))
            Return NewVector.GetDestinationPoint(CenterPoint)
        End Get
    End Property
    Public ReadOnly Property MidAngle() As Double
        Get
            Return Me.StartAngle + (Me.SweepAngle / 2)
        End Get
    End Property
    ''' <summary>
    ''' Both angle setters apply FixAproximationError. Setting StartAngle alone also changes
    ''' SweepAngle, because the end angle stays fixed.
    ''' </summary>
    Public Property StartAngle() As Double
        Get
            Return dStartAngle
        End Get
        Set(ByVal value As Double)
            dStartAngle = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property
    Public Property EndAngle() As Double
        Get
            Return dEndAngle
        End Get
        Set(ByVal value As Double)
            dEndAngle = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property

    ''' <summary>
    ''' Signed and unbounded, so values beyond ±2π are possible, e.g. after InvertSegment adds a
    ''' full turn.
    ''' </summary>
    Public ReadOnly Property SweepAngle() As Double
        Get
            Return EndAngle - StartAngle
        End Get
    End Property

    ''' <summary>
    ''' The getter computes the point from EndAngle with cos and sin. The setter keeps the sign of
    ''' the current sweep by shifting the new direction a full turn when it would flip. Example:
    ''' start 5.0 with a positive sweep and a point at direction 1.0 gives an end of ≈ 7.283.
    ''' </summary>
    Public Property EndPoint() As PointD Implements IComponent.EndPoint
        Get
            Return New PointD(CenterPoint.X + (Math.Cos(EndAngle) * Radius), CenterPoint.Y + (Math.Sin(EndAngle) * Radius))
        End Get
        Set(ByVal value As PointD)
            Dim TempVect As New VectorComponent
            TempVect.GenerateFromStartPointEndPoint(CenterPoint, value)
            If (SweepAngle > 0) And (TempVect.Direction < StartAngle) Then
                EndAngle = TempVect.Direction + (Math.PI * 2)
            ElseIf (SweepAngle < 0) And (TempVect.Direction > StartAngle) Then
                EndAngle = TempVect.Direction - (Math.PI * 2)
            Else
                EndAngle = TempVect.Direction
            End If
        End Set
    End Property
    Public Property StartPoint() As PointD Implements IComponent.StartPoint
        Get
            Return New PointD(CenterPoint.X + (Math.Cos(StartAngle) * Radius), CenterPoint.Y + (Math.Sin(StartAngle) * Radius))
        End Get
        Set(ByVal value As PointD)
            Dim TempVect As New VectorComponent
            TempVect.GenerateFromStartPointEndPoint(CenterPoint, value)
            StartAngle = TempVect.Direction
        End Set
    End Property

    ''' <summary>
    ''' GetIntersectionPoints relies on this value to cast a compared component back to
    ''' RadiusComponent.
    ''' </summary>
    Public ReadOnly Property ComponentType() As ComponentTypes Implements IComponent.ComponentType
        Get
            Return ComponentTypes.Radius
        End Get
    End Property

    Public Property ComponentLocation() As ComponentLocations Implements IComponent.ComponentLocation
        Get
            Return oComponentLocation
        End Get
        Set(ByVal value As ComponentLocations)
            oComponentLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Returns one-element array with GeneratePrime's DrawArc.
    ''' </summary>
    Public Function GenerateGeneralPrimeList() As ADrawItems() Implements IComponent.GenerateGeneralPrimeList
        Dim AryLst() As ADrawItems = {GeneratePrime()}
        Return AryLst
    End Function

    ''' <summary>
    ''' Unlike GenerateCompSeg, this passes the absolute end angle to the RadiusSegment, not the
    ''' sweep.
    ''' </summary>
    Public Function GenerateSegment() As ISegment Implements IComponent.GenerateSegment
        Dim TSeg As RadiusSegment
        TSeg = New RadiusSegment(Me.Radius, Me.CenterPoint.X, Me.CenterPoint.Y, Me.StartAngle, Me.EndAngle)
        Return TSeg
    End Function

    ''' <summary>
    ''' Either branch swaps the start and end angles, so the copy covers the same arc with the sweep
    ''' negated.
    ''' </summary>
    Public Function GenerateReverseLine() As RadiusComponent
        Dim TempLine As New RadiusComponent(Me)
        If EndAngle < StartAngle Then
            TempLine.StartAngle = EndAngle
            TempLine.EndAngle = StartAngle
        Else
            TempLine.StartAngle = EndAngle
            TempLine.EndAngle = StartAngle
        End If

        Return TempLine
    End Function

    ''' <summary>
    ''' Returns the complementary arc: it starts where this one ends and sweeps the rest of the turn
    ''' in the same direction. Example: start 0 and end π/2 give start π/2 and sweep 3π/2; a sweep
    ''' of −π/2 gives −3π/2; a zero sweep gives a full turn. StartAngle must be reassigned first,
    ''' because the new EndAngle is built from it.
    ''' </summary>
    Public Function GenerateInverseLine() As RadiusComponent
        Dim TempLine As RadiusComponent
        Dim RadSwp As Double
        TempLine = New RadiusComponent(Me)
        If TempLine.SweepAngle < 0 Then
            RadSwp = (-2 * Math.PI) - TempLine.SweepAngle
        Else
            RadSwp = (2 * Math.PI) - TempLine.SweepAngle
        End If

        TempLine.StartAngle = TempLine.EndAngle
        TempLine.EndAngle = TempLine.StartAngle + RadSwp
        Return TempLine
    End Function
#End Region

#Region "IADP"
    ''' <summary>
    ''' Writes one child element per field, each holding a Value attribute. Numbers use the
    ''' invariant culture so the text parses the same under any locale, and the location is written
    ''' as its integer value. The ID and the default prime styles are not written.
    ''' </summary>
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim sb As New System.Text.StringBuilder()
        Dim writer As XmlWriter = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings())
        writer.WriteStartElement("RadiusComponent")

        writer.WriteStartElement("CenterPoint", Nothing)
        writer.WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(oCenterPoint, System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()

        writer.WriteStartElement("Radius", Nothing)
        writer.WriteAttributeString("Value", dRadius.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()

        writer.WriteStartElement("StartAngle", Nothing)
        writer.WriteAttributeString("Value", dStartAngle.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()

        writer.WriteStartElement("EndAngle", Nothing)
        writer.WriteAttributeString("Value", dEndAngle.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()

        writer.WriteStartElement("ComponentLocation", Nothing)
        writer.WriteAttributeString("Value", CType(oComponentLocation, Integer).ToString)
        writer.WriteEndElement()

        writer.WriteEndElement()
        writer.Flush()
        writer.Close()

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Parses the text into an XmlDocument and hands the root element to the node overload.
    ''' </summary>
    Public Overrides Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim xmldoc2 As Xml.XmlDocument = New Xml.XmlDocument
        xmldoc2.LoadXml(ADPSerialization)
        Return LoadSerialization(xmldoc2.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' Acts only on an element named RadiusComponent. Unknown children are skipped, and a missing
    ''' Value attribute leaves an empty string, which Double.Parse rejects with an exception. The
    ''' fields are assigned directly, bypassing the setters' FixAproximationError.
    ''' </summary>
    Public Overrides Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim Message As String = ""
        If ADPNode.Name = "RadiusComponent" Then
            For Each ChildNode As XmlNode In ADPNode.ChildNodes
                Dim value As String = ""
                If Not IsNothing(ChildNode.Attributes("Value")) Then
                    value = ChildNode.Attributes("Value").Value
                End If

                Select Case ChildNode.Name
                    Case "CenterPoint"
                        oCenterPoint = SharedLibrary.DrawingHelpers.ParsePointD(value, System.Globalization.CultureInfo.InvariantCulture)
                    Case "Radius"
                        dRadius = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
                    Case "StartAngle"
                        dStartAngle = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
                    Case "EndAngle"
                        dEndAngle = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
                    Case "ComponentLocation"
                        oComponentLocation = CType(CInt(value), ComponentLocations)
                End Select
            Next
        End If
        Return Message
    End Function
#End Region

#Region "Fields"
    ''' <summary>
    ''' These three style values are copied into every DrawArc made by GeneratePrime.
    ''' </summary>
    Public DefaultPrimeLineWidth As Double = 0
    Public DefaultPrimeColor As System.Drawing.Color = Color.White
    Public DefaultPrimeLineStyle As Short = 5
    Private oComponentLocation As ComponentLocations
    Private sID As String = ""



    Private oCenterPoint As PointD
    ''' <summary>
    ''' Radius and both angles start at −1, so a component built with the parameterless constructor
    ''' has a zero sweep until they are assigned.
    ''' </summary>
    Private dRadius As Double = -1
    Private dStartAngle As Double = -1
    Private dEndAngle As Double = -1

#End Region


End Class
