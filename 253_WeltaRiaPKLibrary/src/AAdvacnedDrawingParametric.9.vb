' Builds the closed outline of a shaped frame as line and arc components appended to oComponents,
' with one private routine for each pairing of outer (head) profile and inner (sill) profile:
' rectangular, arch, inverted arch, quarter arch, inverted quarter arch and ogee. Each routine
' reads the shared measurements StartX, StartY, Width, FaceDimension and Radius, and some also
' read Facing, EndX, XAxis and YAxis. From these it works out arc centres, radii and angles, then
' appends the pieces in the order left side, head, right side, sill. The routines report success
' as a Boolean. The quarter-arch routines that need Radius above Width return False and add
' nothing when that still fails after a default radius is requested, and the Facing-based routines
' return False when Facing is neither Out nor In.
Option Explicit On
Option Strict On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports WeltaRia.SharedLibrary
Imports WeltaRia.ClassLibrary
Imports System.Math
Imports System.Xml.XPath
Imports WeltaRia
Imports System.Security.AccessControl

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region " Member Variables "

#End Region ' Member Variables

#Region " Private Functions "

    ''' <summary>
    ''' Rectangular head over an inverted-arch sill. The sill arc is first built on the baseline
    ''' from (StartX, StartY) to (StartX + Width, StartY). The three rectangle sides are drawn from
    ''' StartY, and at the end every component is lifted by the arc box's height, so the arc's depth
    ''' ends up below the rectangle rather than overlapping it.
    ''' </summary>
    Private Function GC_RectOutInvArchIn() As Boolean
        Dim lcFound As Boolean = False
        Dim secondRadBox As System.Drawing.RectangleF
        Dim oSecondRadComp As New RadiusComponent(ComponentLocations.Sill)
        Dim oComponent As IComponent

        'Currently, the Sill is hard-coded
        'The second radius comp will automatically be shifted to connect to the side component

        With oSecondRadComp
            ' The arc's centre and angles come from the two baseline corners and Radius, so the
            ' chord length is Width and Radius sets how deep the curve is.
            .CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY), _
                                                   New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   Me.Radius)

            ' An end angle within 0.0001 of zero is replaced by 2π. This is the same direction,
            ' written at the top of the angle range instead of the bottom, and it is set before
            ' GenerateReverseLine uses the arc.
            If Abs(.EndAngle - 0) < 0.0001 Then .EndAngle = Math.PI * 2


        End With

        ' The arc produced by GenerateReverseLine replaces the original, and only this returned
        ' arc is added to the outline.
        oSecondRadComp = oSecondRadComp.GenerateReverseLine()

        secondRadBox = oSecondRadComp.GetRadiusBox

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                           New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                            ComponentLocations.LeftSide, _
                                            False))
        ' This constructor takes the previously added component as its starting reference,
        ' chaining the head onto the left side. The next call does the same to chain the right
        ' side onto the head.
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                          ComponentLocations.Head, _
                                          False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                           ComponentLocations.RightSide, _
                                           False))

        oComponents.Add(oSecondRadComp)
        ' Runs after every piece has been added, so the left side, head, right side and sill all
        ' move together. The from/to points differ only in Y, by the absolute height of the sill
        ' arc's box. This is the same offset the other arch routines add to their vertical
        ' coordinates by hand.
        For Each oComponent In Components
            oComponent.Translate(New PointD(0, StartY), New PointD(0, StartY + Math.Abs(oSecondRadComp.GetRadiusBox.Height)))
        Next

        lcFound = True

        Return lcFound
    End Function

    ''' <summary>
    ''' Arched head over an inverted-arch sill, both using the same Radius. The sill arc is computed
    ''' first because its box height sets where everything else sits. The sides start at StartY plus
    ''' that height, the head chord is placed FaceDimension above them, and the sill is then lifted
    ''' by the same height so its ends meet the bottom of the sides.
    ''' </summary>
    Private Function GC_ArchOutInvArchIn() As Boolean

        Dim oRadCompHead As RadiusComponent
        Dim oRadCompSill As RadiusComponent

        Dim currentBounding As System.Drawing.RectangleF

        oRadCompHead = New RadiusComponent(ComponentLocations.Head)
        oRadCompSill = New RadiusComponent(ComponentLocations.Sill)

        'Generate a reverse line to go within
        With oRadCompSill

            ' The sill arc spans the baseline chord from left to right. Its box height, taken
            ' after GenerateReverseLine, is the curve's depth, and it is used in absolute value
            ' because the box height can come out negative.
            .CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY), _
                                                   New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   Me.Radius)

        End With

        oRadCompSill = oRadCompSill.GenerateReverseLine()

        currentBounding = oRadCompSill.GetRadiusBox

        With oRadCompHead
            ' The head chord is passed right-to-left, the reverse of the sill's left-to-right
            ' chord. Its Y is StartY + |sill height| + FaceDimension. For example, with StartY 0,
            ' a sill depth of 5 and FaceDimension 10, the head chord sits at Y 15 and the side
            ' lines run from Y 5 to Y 15.
            .CalculateFromStartPointEndPointRadius(New PointD(Me.StartX + Me.Width, Me.StartY + Abs(currentBounding.Height) + Me.FaceDimension), _
                                                   New PointD(Me.StartX, Me.StartY + Abs(currentBounding.Height) + Me.FaceDimension), _
                                                   Me.Radius)
        End With

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Abs(currentBounding.Height)), _
                                          New PointD(Me.StartX, Me.StartY + Abs(currentBounding.Height) + Me.FaceDimension), _
                                           ComponentLocations.LeftSide, _
                                           False))

        ' Only the arc produced by GenerateReverseLine is added, so the head is stored in that
        ' form rather than in the right-to-left order it was calculated in.
        oComponents.Add(oRadCompHead.GenerateReverseLine())

        ' The right side is chained from the head just added and ends at the top of the lifted
        ' sill, (StartX + Width, StartY + |sill height|).
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY + Abs(currentBounding.Height)), _
                                           ComponentLocations.RightSide, _
                                           False))
        With oRadCompSill
            ' The from/to pair differs only by |sill height| in Y, so the sill moves up by its own
            ' depth and its ends line up with the bottoms of the two side lines.
            .Translate(oRadCompSill.StartPoint, _
                       New PointD(oRadCompSill.StartPoint.X, oRadCompSill.StartPoint.Y + Abs(currentBounding.Height)))
        End With

        oComponents.Add(oRadCompSill)

        Return True

    End Function

    ''' <summary>
    ''' Quarter-arch head over a quarter-arch sill, drawn as two concentric arcs: the sill uses
    ''' Radius and the head uses Radius + FaceDimension. The side lines join the two arcs at StartX
    ''' and at EndX, and the Y values are read off each circle at those X positions, so the sides
    ''' are vertical.
    ''' </summary>
    Private Function GC_QtrArchOutQtrArchIn() As Boolean

        Dim oSecondRadComp As RadiusComponent
        Dim oRadCompHead As RadiusComponent
        Dim lcFound As Boolean = False

        oSecondRadComp = New RadiusComponent(ComponentLocations.Sill)
        oRadCompHead = New RadiusComponent(ComponentLocations.Head)

        Dim cX As Double
        ' A nonzero XAxis is used as the centre X. Zero means the centre is derived: at the right
        ' edge (StartX + Width) when Facing is Out, otherwise at the left edge StartX.
        If Me.XAxis <> 0 Then cX = Me.XAxis Else cX = If(Me.Facing = FacingTypes.Out, StartX + Width, StartX)
        Dim cY As Double
        ' A nonzero YAxis is used as the centre Y. Otherwise the centre is placed sqrt(Radius² −
        ' Width²) below StartY, because Tan(Acos(w/r))·w equals sqrt(r² − w²). For example, Width
        ' 30 and Radius 50 give Acos(0.6) ≈ 0.927, Tan ≈ 1.333, times 30 = 40, so the centre Y is
        ' StartY − 40 and the circle is exactly 50 from the opposite corner (30 across, 40 up).
        If Me.YAxis <> 0 Then cY = Me.YAxis Else cY = StartY - (Tan(Acos(Width / Radius)) * (Width))

        Dim center As New PointD(cX, cY)

        ' The sill arc's end points are found by asking the helper for the circle's Y at StartX
        ' and at EndX, rather than by working out angles.
        Dim lnStartY As Double = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.StartX, _
                                                                                                   center, _
                                                                                                   Me.Radius)
        Dim EndY As Double = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.EndX, _
                                                                                               center, _
                                                                                               Me.Radius)
        Dim startPoint As New PointD(Me.StartX, lnStartY)
        Dim endPoint As New PointD(Me.EndX, EndY)

        ' The arc is defined directly by centre, radius and both end points, with no call to a
        ' calculate method, so these four assignments must stay consistent with one another.
        oSecondRadComp.CenterPoint = center
        oSecondRadComp.Radius = Radius
        oSecondRadComp.StartPoint = startPoint
        oSecondRadComp.EndPoint = endPoint

        Dim nbNewY1, nbNewY2 As Double
        ' Same X positions, but on the larger circle of radius Radius + FaceDimension around the
        ' same centre. This gives the head's end points directly outward in Y from the sill's end
        ' points.
        nbNewY1 = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.StartX, _
                                                                                    center, _
                                                                                    Me.Radius + Me.FaceDimension)
        nbNewY2 = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.EndX, _
                                                                                    center, _
                                                                                    Me.Radius + Me.FaceDimension)
        Dim nnewStart As New PointD(Me.StartX, nbNewY1)
        Dim nnewend As New PointD(Me.EndX, nbNewY2)

        oRadCompHead.CenterPoint = center
        oRadCompHead.Radius = Me.Radius + Me.FaceDimension
        oRadCompHead.StartPoint = nnewStart
        oRadCompHead.EndPoint = nnewend

        ' The pieces are added in loop order: left side from sill start up to head start, the head
        ' arc, right side from head end down to sill end, and finally the sill in the form
        ' produced by GenerateReverseLine.
        oComponents.Add(New LineComponent(oSecondRadComp.StartPoint, _
                                           oRadCompHead.StartPoint, _
                                            ComponentLocations.LeftSide, _
                                            False))
        oComponents.Add(oRadCompHead)
        oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                           oSecondRadComp.EndPoint, _
                                            ComponentLocations.RightSide, _
                                            False))
        oComponents.Add(oSecondRadComp.GenerateReverseLine())
        lcFound = True

        Return lcFound


    End Function

    ''' <summary>
    ''' Quarter-arch head over a flat sill. The arc's centre sits sqrt(Radius² − Width²) below
    ''' StartY, at the right edge for Out and the left edge for In, and the arc is lifted by
    ''' FaceDimension. Straight sides then run from the base corners to its ends, and a straight
    ''' sill closes the shape from right to left.
    ''' </summary>
    Private Function GC_QtrArchOutRectIn() As Boolean
        Dim lcFound As Boolean = False
        Dim oRadCompHead As RadiusComponent
        Dim oRadCompSill As RadiusComponent


        ' Radius must be strictly greater than Width for this shape. If it is not,
        ' OnDefaultPropertyRequested is raised for Radius once, and if the value is still not
        ' greater the routine returns False before any component is added.
        If Me.Radius <= Me.Width Then
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
            If Me.Radius <= Me.Width Then Return False
        End If

        Select Case Facing
            Case FacingTypes.Out
                'Use a Recangluar Sill Component
                oRadCompHead = New RadiusComponent(ComponentLocations.Head)

                With oRadCompHead
                    ' With Width 30 and Radius 50 the centre is (StartX + 30, StartY − 40). The
                    ' start angle π/2 lands on (StartX + 30, StartY + 10), the top of the circle
                    ' above the right edge. The end angle π − Acos(0.6) ≈ 2.214 has cosine −0.6
                    ' and sine 0.8, which gives (StartX, StartY). These positions assume the usual
                    ' convention of X from the cosine and Y from the sine.
                    .CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY - (Tan(Acos(Width / Radius)) * (Width)))
                    .Radius = Me.Radius
                    .StartAngle = PI / 2
                    .EndAngle = Math.PI - Acos(Width / Radius)


                End With

                ' The arc is moved from its start point to a point FaceDimension higher, which
                ' moves the whole arc up by FaceDimension. The left side then rises from (StartX,
                ' StartY) to the arc's end, and the right side falls from the arc's start to the
                ' base corner.
                oRadCompHead.Translate(oRadCompHead.StartPoint, _
                                  New PointD(oRadCompHead.StartPoint.X, oRadCompHead.StartPoint.Y + Me.FaceDimension))

                oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                  oRadCompHead.EndPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(oRadCompHead.GenerateReverseLine())

                oComponents.Add(New LineComponent(oRadCompHead.StartPoint, _
                                                  New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   ComponentLocations.RightSide, _
                                                   False))


                ' The flat sill runs from the right base corner back to the left one, closing the
                ' loop at the point where the left side began.
                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), ComponentLocations.Sill, False))

                lcFound = True
            Case FacingTypes.In
                ' The mirror case: the centre is under the left edge, and the arc runs from angle
                ' Acos(Width/Radius) at the right edge to π/2 at the top of the circle above
                ' StartX. With Width 30 and Radius 50 this is from (StartX + 30, StartY) to
                ' (StartX, StartY + 10) before the FaceDimension lift. This arc is tagged with the
                ' Head location.
                oRadCompSill = New RadiusComponent(ComponentLocations.Head)

                With oRadCompSill
                    .CenterPoint = New PointD(Me.StartX, Me.StartY - (Tan(Acos(Width / Radius)) * (Width)))
                    .Radius = Me.Radius
                    .StartAngle = 0 + Acos(Width / Radius)
                    .EndAngle = PI / 2

                End With

                ' The arc is lifted by FaceDimension in the same way as the Out case, and the side
                ' and sill lines are then added in the same order.
                oRadCompSill.Translate(oRadCompSill.StartPoint, _
                                  New PointD(oRadCompSill.StartPoint.X, oRadCompSill.StartPoint.Y + Me.FaceDimension))

                oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                  oRadCompSill.EndPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(oRadCompSill.GenerateReverseLine())

                oComponents.Add(New LineComponent(oRadCompSill.StartPoint, _
                                                  New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   ComponentLocations.RightSide, _
                                                   False))


                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), ComponentLocations.Sill, False))
                lcFound = True
        End Select

        Return lcFound
    End Function

    ''' <summary>
    ''' Rectangular head over a quarter-arch sill. It uses the same circle and angles as the
    ''' quarter-arch head, but without any lift, so the arc is the bottom edge. A rectangle whose
    ''' top is FaceDimension above the arc's higher end is built over it, and the same Radius &gt;
    ''' Width guard applies as in the routine above.
    ''' </summary>
    Private Function GC_RectOutQtrArchIn() As Boolean

        Dim lcFound As Boolean = False
        Dim oRadCompHead As RadiusComponent
        Dim oRadCompSill As RadiusComponent


        If Me.Radius <= Me.Width Then
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
            If Me.Radius <= Me.Width Then Return False
        End If

        Select Case Facing
            Case FacingTypes.Out
                oRadCompSill = New RadiusComponent(ComponentLocations.Sill)

                With oRadCompSill
                    ' The centre is sqrt(Radius² − Width²) below StartY under the right edge. The
                    ' start angle π/2 gives the arc's high end above StartX + Width, and the end
                    ' angle π − Acos(Width/Radius) gives its low end at (StartX, StartY).
                    .CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY - (Tan(Acos(Width / Radius)) * (Width)))
                    .Radius = Me.Radius
                    .StartAngle = PI / 2
                    .EndAngle = Math.PI - Acos(Width / Radius)

                End With

                ' The head height is taken from the arc's start point, the high end on the right,
                ' plus FaceDimension. The left side is therefore longer than the right side by the
                ' arc's rise: with Width 30 and Radius 50 the rise is 10.
                oComponents.Add(New LineComponent(oRadCompSill.EndPoint, _
                                                  New PointD(Me.StartX, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                  New PointD(Me.StartX + Me.Width, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                   ComponentLocations.Head, _
                                                   False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                  oRadCompSill.StartPoint, _
                                                   ComponentLocations.RightSide, _
                                                   False))

                ' The sill arc is added as calculated, without GenerateReverseLine, because the
                ' right side already ends at its start point.
                oComponents.Add(oRadCompSill)



                lcFound = True
            Case FacingTypes.In
                ' The mirror case. The centre is under StartX, and the arc's end point at angle
                ' π/2 is the high end above StartX, so the head height is measured from EndPoint.Y
                ' here rather than from StartPoint.Y. This arc is tagged with the Sill location.
                oRadCompHead = New RadiusComponent(ComponentLocations.Sill)

                With oRadCompHead
                    .CenterPoint = New PointD(Me.StartX, Me.StartY - (Tan(Acos(Width / Radius)) * (Width)))
                    .Radius = Me.Radius
                    .StartAngle = 0 + Acos(Width / Radius)
                    .EndAngle = PI / 2

                End With

                ' The left side starts at the arc's high end and rises by FaceDimension. The right
                ' side later drops from the head to the arc's start point at the right edge.
                oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                                 New PointD(Me.StartX, oRadCompHead.EndPoint.Y + Me.FaceDimension), _
                                                  ComponentLocations.LeftSide, _
                                                  False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX, oRadCompHead.EndPoint.Y + Me.FaceDimension), _
                                                 New PointD(Me.StartX + Me.Width, oRadCompHead.EndPoint.Y + Me.FaceDimension), _
                                                  ComponentLocations.Head, _
                                                  False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oRadCompHead.EndPoint.Y + Me.FaceDimension), _
                                                 oRadCompHead.StartPoint, _
                                                  ComponentLocations.RightSide, _
                                                  False))

                oComponents.Add(oRadCompHead)

                lcFound = True
        End Select

        Return lcFound
    End Function


    ''' <summary>
    ''' Inverted quarter arch for both head and sill. The sill is a quarter-arc of a circle whose
    ''' centre is Radius above the baseline, and the head is a copy of it moved up by FaceDimension.
    ''' Short sides join the two arcs' starts and ends.
    ''' </summary>
    Private Function GC_InvQtrArchOutInvQtrArchIn() As Boolean
        Dim lcFound As Boolean = False

        Select Case Facing
            Case FacingTypes.Out
                Dim oRadCompHead As RadiusComponent
                Dim oRadCompSill As RadiusComponent

                oRadCompSill = New RadiusComponent(ComponentLocations.Sill)
                oRadCompHead = New RadiusComponent(ComponentLocations.Head)

                With oRadCompSill
                    ' The centre is (StartX + Width, StartY + Radius), so angle 3π/2 is the
                    ' circle's lowest point (StartX + Width, StartY). Angle π + Acos(Width/Radius)
                    ' reaches back to X = StartX at height StartY + Radius − sqrt(Radius² −
                    ' Width²). With Width 30 and Radius 50 that height is StartY + 10.
                    .CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = PI + Acos(Me.Width / Me.Radius)
                    .EndAngle = PI + (PI / 2)
                End With

                ' The head is built from the sill so that it takes the sill's radius and angles.
                ' Only its location tag and centre are changed afterwards.
                oRadCompHead = New RadiusComponent(oRadCompSill)
                oRadCompHead.ComponentLocation = ComponentLocations.Head

                With oRadCompHead
                    ' Raising the centre by FaceDimension moves both arc ends up by the same
                    ' amount, so the two side lines are vertical and each is FaceDimension long.
                    .CenterPoint = New PointD(oRadCompHead.CenterPoint.X, oRadCompHead.CenterPoint.Y + Me.FaceDimension)
                End With


                oComponents.Add(New LineComponent(oRadCompSill.StartPoint, _
                                                  oRadCompHead.StartPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(oRadCompHead)
                oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                                  oRadCompSill.EndPoint, _
                                                   ComponentLocations.RightSide, _
                                                   False))
                ' The sill is added in the form produced by GenerateReverseLine, closing the loop
                ' from the right side back to the left.
                oComponents.Add(oRadCompSill.GenerateReverseLine())
                lcFound = True
            Case FacingTypes.In
                Dim oRadCompHead As RadiusComponent
                Dim oRadCompSill As RadiusComponent

                oRadCompSill = New RadiusComponent(ComponentLocations.Sill)
                oRadCompHead = New RadiusComponent(ComponentLocations.Head)

                With oRadCompSill
                    ' The mirror case: the centre is above the left edge. Angle 3π/2 gives
                    ' (StartX, StartY), and 2π − Acos(Width/Radius) gives X = StartX + Width at
                    ' StartY + Radius − sqrt(Radius² − Width²). With Width 30 and Radius 50 that
                    ' is StartY + 10.
                    .CenterPoint = New PointD(Me.StartX, Me.StartY + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = (PI / 2) + PI
                    .EndAngle = (2 * PI) - (Acos(Me.Width / Me.Radius))
                End With

                ' As in the Out case, the head copies the sill and only its tag and centre change.
                ' The lines and arcs are then added in the same loop order.
                oRadCompHead = New RadiusComponent(oRadCompSill)
                oRadCompHead.ComponentLocation = ComponentLocations.Head

                With oRadCompHead
                    .CenterPoint = New PointD(oRadCompHead.CenterPoint.X, oRadCompHead.CenterPoint.Y + Me.FaceDimension)
                End With


                oComponents.Add(New LineComponent(oRadCompSill.StartPoint, _
                                                  oRadCompHead.StartPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(oRadCompHead)
                oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                                  oRadCompSill.EndPoint, _
                                                   ComponentLocations.RightSide, _
                                                   False))
                oComponents.Add(oRadCompSill.GenerateReverseLine())
                lcFound = True
        End Select

        Return lcFound
    End Function

    ''' <summary>
    ''' Inverted-quarter-arch head over a flat sill. The head circle's centre is placed
    ''' FaceDimension + Radius above StartY, so the arc's lowest point sits FaceDimension above the
    ''' base. The sides and a right-to-left sill line close the shape. There is no Radius &gt; Width
    ''' guard here.
    ''' </summary>
    Private Function GC_InvQtrArchOutRectIn() As Boolean
        Dim lcFound As Boolean = False

        Select Case Facing
            Case FacingTypes.Out
                Dim oRadCompHead As RadiusComponent

                oRadCompHead = New RadiusComponent(ComponentLocations.Head)

                With oRadCompHead
                    ' Angle 3π/2 gives the arc's low end (StartX + Width, StartY + FaceDimension).
                    ' Angle π + Acos(Width/Radius) gives the high end over StartX. The left side
                    ' runs from the base corner up to that high end.
                    .CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = PI + Acos(Me.Width / Me.Radius)
                    .EndAngle = PI + (PI / 2)
                End With


                oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                  oRadCompHead.StartPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))

                oComponents.Add(oRadCompHead)
                oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                                  New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   ComponentLocations.RightSide, _
                                                   False))
                ' The flat sill goes from the right base corner back to (StartX, StartY), where
                ' the left side started.
                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                  New PointD(Me.StartX, Me.StartY), _
                                                   ComponentLocations.Sill, _
                                                   False))
                lcFound = True
            Case FacingTypes.In
                Dim oRadCompHead As RadiusComponent

                oRadCompHead = New RadiusComponent(ComponentLocations.Head)

                With oRadCompHead
                    ' The mirror case: the centre is over StartX. The start angle 3π/2 is the low
                    ' point at (StartX, StartY + FaceDimension), and the end angle reaches StartX
                    ' + Width at the higher end.
                    .CenterPoint = New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = (PI / 2) + PI
                    .EndAngle = (2 * PI) - (Acos(Me.Width / Me.Radius))
                End With


                oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                  oRadCompHead.StartPoint, _
                                                   ComponentLocations.LeftSide, _
                                                   False))
                oComponents.Add(oRadCompHead)
                oComponents.Add(New LineComponent(oRadCompHead.EndPoint, _
                                                  New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                   ComponentLocations.RightSide, _
                                                   False))
                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                  New PointD(Me.StartX, Me.StartY), _
                                                   ComponentLocations.Sill, _
                                                   False))

                lcFound = True
        End Select

        Return lcFound
    End Function

    ''' <summary>
    ''' Rectangular head over an inverted-quarter-arch sill. The sill arc's centre is Radius above
    ''' StartY, so the arc's lowest point is on the baseline. The rectangle's top is FaceDimension
    ''' above the arc's start point.
    ''' </summary>
    Private Function GC_RectOutInvQtrArchIn() As Boolean

        Dim lcFound As Boolean = False

        Select Case Facing
            Case FacingTypes.Out
                Dim oRadCompSill As RadiusComponent

                oRadCompSill = New RadiusComponent(ComponentLocations.Sill)

                With oRadCompSill
                    ' For Out, the start point at angle π + Acos(Width/Radius) is the high end at
                    ' StartX, and the end point at 3π/2 is (StartX + Width, StartY). The head
                    ' height therefore comes from the high end, and the right side is longer than
                    ' the left by the arc's rise.
                    .CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = PI + Acos(Me.Width / Me.Radius)
                    .EndAngle = PI + (PI / 2)
                End With

                oComponents.Add(New LineComponent(oRadCompSill.StartPoint, _
                                                  New PointD(Me.StartX, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                  ComponentLocations.LeftSide, _
                                                  False))


                oComponents.Add(New LineComponent(New PointD(Me.StartX, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                  New PointD(Me.StartX + Me.Width, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                   ComponentLocations.Head, _
                                                   False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oRadCompSill.StartPoint.Y + Me.FaceDimension), _
                                                  oRadCompSill.EndPoint, _
                                                   ComponentLocations.RightSide, _
                                                   False))

                ' The sill is added in the form produced by GenerateReverseLine.
                oComponents.Add(oRadCompSill.GenerateReverseLine())

                lcFound = True
            Case FacingTypes.In
                Dim oRadCompSill As RadiusComponent

                oRadCompSill = New RadiusComponent(ComponentLocations.Sill)

                With oRadCompSill
                    ' For In, the start point at 3π/2 is (StartX, StartY) and the end point is the
                    ' high end at StartX + Width. The head height is taken from EndPoint.Y, so the
                    ' head is still FaceDimension above the arc's higher end.
                    .CenterPoint = New PointD(Me.StartX, Me.StartY + Me.Radius)
                    .Radius = Me.Radius
                    .StartAngle = (PI / 2) + PI
                    .EndAngle = (2 * PI) - (Acos(Me.Width / Me.Radius))
                End With

                ' The left side starts at the arc's low end and rises to the head height, so it is
                ' the longer side in this facing.
                oComponents.Add(New LineComponent(oRadCompSill.StartPoint, _
                                                  New PointD(Me.StartX, oRadCompSill.EndPoint.Y + Me.FaceDimension), _
                                                   ComponentLocations.LeftSide, _
                                                   False))


                oComponents.Add(New LineComponent(New PointD(Me.StartX, oRadCompSill.EndPoint.Y + Me.FaceDimension), _
                                                  New PointD(Me.StartX + Me.Width, oRadCompSill.EndPoint.Y + Me.FaceDimension), _
                                                   ComponentLocations.Head, _
                                                   False))

                oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oRadCompSill.EndPoint.Y + Me.FaceDimension), _
                                                  oRadCompSill.EndPoint, _
                                                   ComponentLocations.RightSide, _
                                                   False))

                oComponents.Add(oRadCompSill.GenerateReverseLine())
                lcFound = True
        End Select

        Return lcFound

    End Function

    ''' <summary>
    ''' Ogee head over an ogee sill. Each ogee is three equal-radius arcs: two outer circles centred
    ''' at the left and right edges, and a middle circle centred at mid-width, placed so that its
    ''' centre is 2·Radius from each outer centre. This means it touches each outer circle at one
    ''' point. The head circles sit FaceDimension higher than the sill circles.
    ''' </summary>
    Private Function GC_OgeeOutOgeeIn() As Boolean
        Dim lcFound As Boolean = False

        Dim lnReverse1EndAngle, lnReverse1StartAngle As Double
        Dim lnReverse2EndAngle, lnReverse2StartAngle As Double
        Dim lnReverse3EndAngle, lnReverse3StartAngle As Double
        Dim lnReverse4EndAngle, lnReverse4StartAngle As Double


        ' This is sqrt((2R)² − (Width/2)²), the vertical gap between an outer centre and the
        ' middle centre that makes their distance exactly 2R. For example, Width 60 and Radius 50
        ' give Asin(0.3) ≈ 0.305, Cos ≈ 0.954, times 100 ≈ 95.39, and sqrt(30² + 95.39²) ≈ 100.
        Dim lnNewStartY As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        Dim lnNewStartY1 As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The left head centre is Radius above the top of the left side, so its angle 3π/2 lands
        ' on (StartX, StartY + FaceDimension), where the left side ends.
        Dim InnerPoint As New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Radius)


        Dim NewStart As New PointD(Me.StartX + (Me.Width / 2), InnerPoint.Y - lnNewStartY)

        Dim Newend As New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Radius)

        Dim lctSegVector, rctSegVector As VectorComponent
        Dim lctSegVector1, rctSegVector1 As VectorComponent

        lctSegVector = New VectorComponent
        ' The direction from the left centre toward the middle centre is where the two circles
        ' touch. It is taken as the left arc's end angle, and the same direction turned by π is
        ' taken as the middle arc's start angle.
        lctSegVector.GenerateFromStartPointEndPoint(InnerPoint, NewStart)
        lnReverse1EndAngle = lctSegVector.AbsoluteDirection
        lctSegVector.Direction += Math.PI
        lnReverse1StartAngle = lctSegVector.AbsoluteDirection

        rctSegVector = New VectorComponent
        ' The same is done on the right: the direction from the right centre toward the middle
        ' centre ends the right arc, and its opposite bounds the middle arc on that side.
        rctSegVector.GenerateFromStartPointEndPoint(Newend, NewStart)
        lnReverse2EndAngle = rctSegVector.AbsoluteDirection
        rctSegVector.Direction = rctSegVector.Direction + Math.PI
        lnReverse2StartAngle = rctSegVector.AbsoluteDirection

        Dim lnNewStartY0 As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        Dim lnNewStartY2 As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The sill circles use the same layout without the FaceDimension offset. Their 3π/2 points
        ' are the base corners (StartX, StartY) and (StartX + Width, StartY).
        Dim InnerPointtop As New PointD(Me.StartX, Me.StartY + Me.Radius)

        Dim NewStarttop As New PointD(Me.StartX + (Me.Width / 2), InnerPointtop.Y - lnNewStartY0)
        Dim newendtop As New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)

        lctSegVector1 = New VectorComponent
        lctSegVector1.GenerateFromStartPointEndPoint(InnerPointtop, NewStarttop)
        lnReverse3EndAngle = lctSegVector1.AbsoluteDirection
        lctSegVector1.Direction += Math.PI
        lnReverse3StartAngle = lctSegVector1.AbsoluteDirection


        rctSegVector1 = New VectorComponent
        rctSegVector1.GenerateFromStartPointEndPoint(newendtop, NewStarttop)
        lnReverse4EndAngle = rctSegVector1.AbsoluteDirection
        rctSegVector1.Direction = rctSegVector1.Direction + Math.PI
        lnReverse4StartAngle = rctSegVector1.AbsoluteDirection

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.LeftSide, _
                                             False))
        ' The head is added left to right: left circle from 3π/2 to the touch point, middle circle
        ' between its two touch points, then right circle from its touch point back to 3π/2 at the
        ' top of the right side.
        oComponents.Add(New RadiusComponent(Me.Radius, InnerPoint, PI + (PI / 2), lnReverse1EndAngle, ComponentLocations.Head))
        oComponents.Add(New RadiusComponent(Me.Radius, NewStart, lnReverse1StartAngle, lnReverse2StartAngle, ComponentLocations.Head))
        oComponents.Add(New RadiusComponent(Me.Radius, Newend, lnReverse2EndAngle, PI + (PI / 2), ComponentLocations.Head))
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                             ComponentLocations.RightSide, _
                                             False))
        ' The sill is added right to left, mirroring the head order: right circle from 3π/2 to its
        ' touch point, middle circle between its touch points, then left circle back to 3π/2 at
        ' (StartX, StartY).
        oComponents.Add(New RadiusComponent(Me.Radius, newendtop, PI + (PI / 2), lnReverse4EndAngle, ComponentLocations.Sill))
        oComponents.Add(New RadiusComponent(Me.Radius, NewStarttop, lnReverse4StartAngle, lnReverse3StartAngle, ComponentLocations.Sill))
        oComponents.Add(New RadiusComponent(Me.Radius, InnerPointtop, lnReverse3EndAngle, PI + (PI / 2), ComponentLocations.Sill))
        lcFound = True

        Return lcFound
    End Function

    ''' <summary>
    ''' Ogee head over a flat sill. The head arcs are built exactly as in the full ogee routine, and
    ''' the sill is a straight line from the right base corner back to the left one.
    ''' </summary>
    Private Function GC_OgeeOutRectIn() As Boolean

        Dim lcFound As Boolean = False

        Dim lnReverse1EndAngle, lnReverse1StartAngle As Double
        Dim lnReverse2EndAngle, lnReverse2StartAngle As Double
        Dim lnNewStartY As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        Dim lnNewStartY1 As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The head circles are centred FaceDimension + Radius above StartY, so each outer arc
        ' starts at 3π/2 on top of its side line.
        Dim InnerPoint As New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Radius)
        Dim NewStart As New PointD(Me.StartX + (Me.Width / 2), InnerPoint.Y - lnNewStartY)
        Dim Newend As New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Radius)
        Dim lctSegVector, rctSegVector As VectorComponent

        lctSegVector = New VectorComponent
        lctSegVector.GenerateFromStartPointEndPoint(InnerPoint, NewStart)
        lnReverse1EndAngle = lctSegVector.AbsoluteDirection
        lctSegVector.Direction += Math.PI
        lnReverse1StartAngle = lctSegVector.AbsoluteDirection


        rctSegVector = New VectorComponent
        rctSegVector.GenerateFromStartPointEndPoint(Newend, NewStart)
        lnReverse2EndAngle = rctSegVector.AbsoluteDirection
        rctSegVector.Direction = rctSegVector.Direction + Math.PI
        lnReverse2StartAngle = rctSegVector.AbsoluteDirection

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.LeftSide, _
                                             False))

        ' The three head arcs run left circle, middle circle, right circle, with their angles
        ' taken from the touch-point directions computed above.
        oComponents.Add(New RadiusComponent(Me.Radius, InnerPoint, PI + (PI / 2), lnReverse1EndAngle, ComponentLocations.Head))
        oComponents.Add(New RadiusComponent(Me.Radius, NewStart, lnReverse1StartAngle, lnReverse2StartAngle, ComponentLocations.Head))
        oComponents.Add(New RadiusComponent(Me.Radius, Newend, lnReverse2EndAngle, PI + (PI / 2), ComponentLocations.Head))
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                            ComponentLocations.RightSide, _
                                             False))
        ' A straight right-to-left sill closes the loop at (StartX, StartY).
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY), _
                                            ComponentLocations.Sill, _
                                             False))
        lcFound = True

        Return lcFound

    End Function

    ''' <summary>
    ''' Rectangular head over an ogee sill. A straight-sided rectangle FaceDimension tall is drawn
    ''' first, and the sill uses the ogee circle layout with centres Radius above StartY, so its
    ''' outer arcs meet the base corners.
    ''' </summary>
    Private Function GC_RectOutOgeeIn() As Boolean
        Dim lcFound As Boolean = False
        Dim lnReverse1EndAngle, lnReverse1StartAngle As Double
        Dim lnReverse2EndAngle, lnReverse2StartAngle As Double
        Dim lnNewStartY As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        Dim lnNewStartY1 As Double = Cos(Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' No FaceDimension offset here: the outer centres sit Radius above StartY, so their 3π/2
        ' points are the bottom ends of the two side lines.
        Dim InnerPoint As New PointD(Me.StartX, Me.StartY + Me.Radius)
        Dim NewStart As New PointD(Me.StartX + (Me.Width / 2), InnerPoint.Y - lnNewStartY)
        Dim Newend As New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)
        Dim lctSegVector, rctSegVector As VectorComponent

        lctSegVector = New VectorComponent
        lctSegVector.GenerateFromStartPointEndPoint(InnerPoint, NewStart)
        lnReverse1EndAngle = lctSegVector.AbsoluteDirection
        lctSegVector.Direction += Math.PI
        lnReverse1StartAngle = lctSegVector.AbsoluteDirection

        rctSegVector = New VectorComponent
        rctSegVector.GenerateFromStartPointEndPoint(Newend, NewStart)
        lnReverse2EndAngle = rctSegVector.AbsoluteDirection
        rctSegVector.Direction = rctSegVector.Direction + Math.PI
        lnReverse2StartAngle = rctSegVector.AbsoluteDirection

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.LeftSide, _
                                             False))
        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.Head, _
                                             False))
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                             ComponentLocations.RightSide, _
                                             False))
        ' The sill arcs are added right to left, following the right side down, so the loop ends
        ' at the left base corner where the left side began.
        oComponents.Add(New RadiusComponent(Me.Radius, Newend, PI + (PI / 2), lnReverse2EndAngle, ComponentLocations.Sill))
        oComponents.Add(New RadiusComponent(Me.Radius, NewStart, lnReverse2StartAngle, lnReverse1StartAngle, ComponentLocations.Sill))
        oComponents.Add(New RadiusComponent(Me.Radius, InnerPoint, lnReverse1EndAngle, PI + (PI / 2), ComponentLocations.Sill))
        lcFound = True

        Return lcFound
    End Function

#End Region

End Class
