' Builds closed outlines for a component by appending line and arc segments to oComponents, with
' one private GC_ function for each pairing of outer and inner edge shape (peaked, rectangular,
' circular arch, inverted arch, ellipse and quarter-ellipse). Each function reads the shared
' geometry (StartX, StartY, Width, Height, FaceDimension, Radius, the sub-axes and Facing) and
' returns True once its segments are added, or False without adding anything. Segments are added
' in walking order (left side, head, right side, sill), so each new piece starts where the last
' one ended. Many lines are built from the previously added component for this reason. The ellipse
' builders depend on GC_EllipseRadiusComponents returning exactly three arcs, and they trim or
' re-angle those arcs before adding them.
Imports System.ComponentModel
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, INotifyPropertyChanged

#Region "Variables"


#End Region

#Region "General Custom Components"

    ''' <SUMMARY>
    ''' This sub creates a line relative to the passed start position of the left side of the component.
    ''' </SUMMARY>
    Private Function GC_PeakedOutInvPeakedIn() As Boolean
        ' Six chained segments: a vertical left side of length FaceDimension centred at
        ' mid-height, up to a peak at the top centre, down to a matching right side, then down to
        ' a point at the bottom centre and back. With StartX=0, StartY=0, Width=10, Height=20,
        ' FaceDimension=4 the points are (0,8),(0,12),(5,20),(10,12),(10,8),(5,0) and back to
        ' (0,8).
        Dim rBool As Boolean = False

        oComponents.Add(New LineComponent(New PointD(StartX, StartY + Height / 2 - FaceDimension / 2), New PointD(StartX, StartY + Height / 2 + FaceDimension / 2), ComponentLocations.LeftSide))
        ' Passing the last added component as the first argument makes this line continue from
        ' where that component ended, so the order of these Add calls is the order of the outline.
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2 + FaceDimension / 2), ComponentLocations.RightHead))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2 - FaceDimension / 2), ComponentLocations.RightSide))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY), ComponentLocations.RightSill))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY + Height / 2 - FaceDimension / 2), ComponentLocations.LeftSill))
        ' There is no failure path, so this builder returns True.
        rBool = True

        Return rBool
    End Function

    ''' <SUMMARY>
    ''' This sub creates a line relative to the passed start position of the left side of the component.
    ''' </SUMMARY>
    Private Function GC_RectOutPeakIn() As Boolean
        Dim rBool As Boolean = False
        ' The left side rises FaceDimension from the origin, and the head runs the full width at
        ' StartY+FaceDimension. The sill returns in two diagonals through a point at half
        ' FaceDimension in the middle. With Width=10 and FaceDimension=2 that middle point is
        ' (5,1).
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.Head))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY + FaceDimension / 2), ComponentLocations.RightSill))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.LeftSill))
        rBool = True
        Return rBool
    End Function

    ''' <SUMMARY>
    ''' This sub creates an arch at the outside edge, and an ellipse on the inside.  If this
    ''' returns false it is impossible to create the ellipse.
    ''' </SUMMARY>
    Private Function GC_ArchOutEllipseIn() As Boolean
        ' Both ellipses below share the centre leftPoint. The head ellipse grows each semi-axis
        ' and MinorRadius by FaceDimension, so it sits FaceDimension outside the sill ellipse.
        Dim xSpan As Double = MathHelpers.EllipseCalculator.GetSubXAxisLength(Me)
        Dim ySpan As Double = MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)

        Dim leftPoint As New PointD(StartX + xSpan, StartY)
        Dim sillArcs As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(xSpan, ySpan, MinorRadius, leftPoint, ComponentLocations.RightSill)
        ' Any count other than three means the sill ellipse could not be built; returning here
        ' leaves oComponents untouched.
        If sillArcs.Count <> 3 Then
            Return False
        End If

        Dim cal As MathHelpers.EllipseCalculator = Nothing
        ' The call is relied on to fill cal with the head ellipse's calculator, which is used just
        ' below.
        Dim headArcs As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(xSpan + FaceDimension, ySpan + FaceDimension, MinorRadius + FaceDimension, leftPoint, ComponentLocations.Head, cal)
        If headArcs.Count <> 3 Then
            Return False
        End If

        ' Item2 is the angle on the head ellipse at horizontal offset xSpan from the centre. The
        ' middle head arc is re-spanned symmetrically about π/2 to that angle, e.g. x2=0.5 gives
        ' start ≈2.64 and end 0.5 rad.
        Dim x2 As Double = cal.CalculateAngle(xSpan).Item2
        If x2 > 0 Then
            headArcs(1).StartAngle = Math.PI - x2
            headArcs(1).EndAngle = x2
        End If

        ' Only the middle head arc joins the outline, but all three sill arcs are kept. The side
        ' lines are taken from the arcs' points after their angles are set, so they meet the
        ' re-spanned arc.
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), headArcs(1).StartPoint, ComponentLocations.LeftSide))
        Me.oComponents.Add(headArcs(1))
        Me.oComponents.Add(New LineComponent(Me.oComponents.Last, sillArcs.First.StartPoint, ComponentLocations.RightSide))
        Me.oComponents.AddRange(sillArcs)

        Return True
    End Function

    ''' <summary>
    ''' Creates an Elliptical-eyebrow shape with elliptical outsides arches in an arch-shaped opening.
    ''' </summary>
    Private Function GC_EllipticalEyebrowOutEllipseIn() As Boolean
        ' Works like GC_ArchOutEllipseIn, but keeps all three head arcs and stretches the outer
        ' two instead of re-spanning the middle one.
        Dim xSpan As Double = MathHelpers.EllipseCalculator.GetSubXAxisLength(Me)
        Dim ySpan As Double = MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)

        Dim leftPoint As New PointD(StartX + xSpan, StartY)
        Dim cal As MathHelpers.EllipseCalculator = Nothing
        Dim sillArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(xSpan, ySpan, MinorRadius, leftPoint, ComponentLocations.RightSill)
        If sillArcs.Count = 3 Then
            Dim headArcs As IList(Of RadiusComponent) = _
                GC_EllipseRadiusComponents(xSpan + FaceDimension, ySpan + FaceDimension, _
                                           MinorRadius + FaceDimension, leftPoint, ComponentLocations.Head, cal)
            If headArcs.Count = 3 Then
                ' cal is only filled by the head call, since the sill call passes no calculator.
                Dim x2 As Double = cal.CalculateAngle(xSpan).Item2
                If x2 > 0 Then
                    ' Widening the first arc's start and the last arc's end by x2 carries the head
                    ' outward to meet the side lines.
                    headArcs(0).StartAngle -= x2
                    headArcs(2).EndAngle += x2
                End If
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), headArcs.First.StartPoint, ComponentLocations.LeftSide))
                oComponents.AddRange(headArcs)
                oComponents.Add(New LineComponent(headArcs.Last.EndPoint, sillArcs.First.StartPoint, ComponentLocations.RightSide))
                oComponents.AddRange(sillArcs)
                Return True
            End If
        End If
        ' Reached when either ellipse did not yield three arcs; nothing has been added by then.
        Return False
    End Function


    ''' <SUMMARY>
    ''' Creates an ellipsical-eyebrow shape in an arch-shaped opening.
    ''' </SUMMARY>
    Private Function GC_QuarterArchOutQuarterEllipseIn() As Boolean
        Dim xSpan As Double = MathHelpers.EllipseCalculator.GetSubXAxisLength(Me)
        Dim ySpan As Double = MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)

        ' Double.Epsilon is only a placeholder X; each facing other than Left or Right is rejected
        ' further down before anything is added.
        Dim ellipseCenter As New PointD(Double.Epsilon, StartY)
        Select Case Facing
            ' The quarter ellipse is centred on the edge opposite the facing direction: the right
            ' edge for Left, the left edge for Right.
            Case FacingTypes.Left
                ellipseCenter.X = StartX + Width
            Case FacingTypes.Right
                ellipseCenter.X = StartX
        End Select

        Dim ellipseArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(xSpan, ySpan, MinorRadius, _
                                       ellipseCenter, ComponentLocations.RightSill)
        If ellipseArcs.Count <> 3 Then
            Return False
        End If

        ' Need arc from sill to generate head:
        Dim headArc As RadiusComponent = GetHeadArcFromSill(ellipseArcs(1), FaceDimension)

        ' Angle on center line from ellipse center:
        Dim ang As Double = Math.Acos(Width / headArc.Radius)

        Select Case Facing
            Case FacingTypes.Left
                ' For Left the head spans the upper-left quadrant from π−ang to π/2 (≈2.094 to
                ' 1.571 in the example). The sill's middle arc is clipped to start at the top, and
                ' arcs 1 and 2 are used.
                headArc.StartAngle = Math.PI - ang
                headArc.EndAngle = Math.PI / 2
                ellipseArcs(1).StartAngle = Math.PI / 2
                Me.Components.Add(New LineComponent(New PointD(StartX, StartY), headArc.StartPoint, ComponentLocations.LeftSide))
                Me.Components.Add(headArc)
                ' Need line to ellipse end:
                Me.Components.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), ellipseArcs(1).StartPoint, ComponentLocations.RightSide))
                Me.Components.AddRange(New IComponent() {ellipseArcs(1), ellipseArcs(2)})

            Case FacingTypes.Right
                ' Mirror of the Left case: the head runs from the top down to ang, the middle sill
                ' arc ends at the top, and arcs 0 and 1 are used.
                headArc.StartAngle = Math.PI / 2
                headArc.EndAngle = ang
                ellipseArcs(1).EndAngle = Math.PI / 2
                ' The left side starts at the clipped sill arc's end, so the angle change on the
                ' line above must happen first.
                Me.Components.Add(New LineComponent(ellipseArcs(1).EndPoint, headArc.StartPoint, ComponentLocations.LeftSide))
                Me.Components.Add(headArc)
                ' Need line to ellipse end:
                Me.Components.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), ellipseArcs(0).StartPoint, ComponentLocations.RightSide))
                Me.Components.AddRange(New IComponent() {ellipseArcs(0), ellipseArcs(1)})
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Creates a quarter-elliptical eyebrow shape in an arch-shaped opening.
    ''' </summary>
    Private Function GC_QuarterEllipticalEyebrowOutQuarterEllipseIn() As Boolean
        Dim xSpan As Double = MathHelpers.EllipseCalculator.GetSubXAxisLength(Me)
        Dim ySpan As Double = MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)

        ' Facing is checked before any arc is built, so unsupported values return False at once.
        Dim ellipseCenter As New PointD(Double.Epsilon, StartY)
        Select Case Facing
            Case FacingTypes.Left
                ellipseCenter.X = StartX + Width
            Case FacingTypes.Right
                ellipseCenter.X = StartX
            Case Else
                Return False
        End Select

        Dim cal1 As MathHelpers.EllipseCalculator = Nothing
        Dim cal2 As MathHelpers.EllipseCalculator = Nothing
        ' Two calculators are kept because head and sill are different ellipses and each needs its
        ' own angle lookup.
        Dim sillArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(xSpan, ySpan, MinorRadius, ellipseCenter, ComponentLocations.Sill, cal1)
        If sillArcs.Count <> 3 Then
            Return False
        End If

        Dim headArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(xSpan + FaceDimension, ySpan + FaceDimension, MinorRadius + FaceDimension, _
                                       ellipseCenter, ComponentLocations.Head, cal2)
        If headArcs.Count <> 3 Then
            Return False
        End If

        Select Case Facing
            Case FacingTypes.Left
                ' For Left the right-hand head arc and the left-hand sill arc are dropped. The
                ' remaining ends are then cut where the head reaches Width from the centre and at
                ' the top (π/2) where head and sill meet.
                headArcs.RemoveAt(2)
                sillArcs.RemoveAt(0)
                headArcs.First.StartAngle = Math.PI - cal2.CalculateAngle(Width).Item2
                headArcs.Last.EndAngle = Math.PI / 2
                sillArcs.First.StartAngle = Math.PI / 2

            Case FacingTypes.Right
                ' Right mirrors Left: the left-hand head arc and the right-hand sill arc are
                ' dropped, and the head is cut at the angle found for Width.
                headArcs.RemoveAt(0)
                sillArcs.RemoveAt(2)
                headArcs.First.StartAngle = Math.PI / 2
                headArcs.Last.EndAngle = cal2.CalculateAngle(Width).Item2
                sillArcs.Last.EndAngle = Math.PI / 2
        End Select

        ' Assembly is shared by both facings: a line from the sill's end to the head's start, the
        ' head arcs, a line from the last head arc to the first sill arc, then the sill arcs.
        Me.Components.Add(New LineComponent(sillArcs.Last.EndPoint, headArcs.First.StartPoint, ComponentLocations.LeftSide))
        Me.Components.AddRange(headArcs)
        Me.Components.Add(New LineComponent(Me.Components.Last, sillArcs.First.StartPoint, ComponentLocations.RightSide))
        Me.Components.AddRange(sillArcs)

        Return True
    End Function

    ''' <SUMMARY>
    ''' Creates a quarter-ellipsoidal eyebrow shape in an arch-shaped opening.
    ''' </SUMMARY>
    Private Function GC_QuarterArchOutQuarterEllipticalMajorEyebrowIn() As Boolean
        ' The centre sits SubMajorAxis inside the edge on the facing side, so the ellipse extends
        ' past the opening. For Left it is SubMajorAxis right of StartX; for Right it is
        ' SubMajorAxis left of StartX+Width.
        Dim ellipseCenter As New PointD(Double.Epsilon, StartY)
        Select Case Facing
            Case FacingTypes.Left
                ellipseCenter.X = StartX + Me.SubMajorAxis
            Case FacingTypes.Right
                ellipseCenter.X = StartX + Width - Me.SubMajorAxis
        End Select

        Dim cal1 As MathHelpers.EllipseCalculator = Nothing
        Dim cal2 As MathHelpers.EllipseCalculator = Nothing
        Dim sillArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(Me.SubMajorAxis, Me.SubMinorAxis, Me.MinorRadius, _
                                       ellipseCenter, ComponentLocations.Sill, cal1)
        If sillArcs.Count <> 3 Then
            Return False
        End If
        Dim headArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(Me.SubMajorAxis + Me.FaceDimension, _
                                       Me.SubMinorAxis + Me.FaceDimension, _
                                       Me.MinorRadius + Me.FaceDimension, _
                                       ellipseCenter, ComponentLocations.Head, cal2)
        If headArcs.Count <> 3 Then
            Return False
        End If
        ' xDif is the horizontal distance from the centre to the far edge of the opening.
        ' SubMajorAxis=10 and Width=4 give xDif=6, so for Left the head runs from π−angle(10) to
        ' π−angle(6).
        Dim xDif As Double = Me.SubMajorAxis - Me.Width
        Select Case Facing
            Case FacingTypes.Left
                ' Index 2 is removed before index 0 so the second index is still valid; in the
                ' other order the list would have only two items when RemoveAt(2) ran. Only the
                ' middle head arc is left.
                headArcs.RemoveAt(2)
                headArcs.RemoveAt(0)
                sillArcs.RemoveAt(0)
                ' For Left both edges lie left of the centre, so angles are mirrored as π minus
                ' the calculator's result. The sill is cut at xDif to meet the right side line.
                headArcs.First.StartAngle = Math.PI - cal2.CalculateAngle(Me.SubMajorAxis).Item2
                headArcs.Last.EndAngle = Math.PI - cal2.CalculateAngle(xDif).Item2
                sillArcs.First.StartAngle = Math.PI - cal1.CalculateAngle(xDif).Item2
            Case FacingTypes.Right
                headArcs.RemoveAt(2)
                headArcs.RemoveAt(0)
                sillArcs.RemoveAt(2)
                ' For Right the edges lie right of the centre, so the calculator's angles are used
                ' directly.
                headArcs.First.StartAngle = cal2.CalculateAngle(xDif).Item2
                headArcs.Last.EndAngle = cal2.CalculateAngle(Me.SubMajorAxis).Item2
                sillArcs.Last.EndAngle = cal1.CalculateAngle(xDif).Item2
            Case Else
                Return False
        End Select
        Me.Components.Add(New LineComponent(sillArcs.Last.EndPoint, headArcs.First.StartPoint, ComponentLocations.LeftSide))
        Me.Components.AddRange(headArcs)
        Me.Components.Add(New LineComponent(Me.Components.Last, sillArcs.First.StartPoint, ComponentLocations.RightSide))
        Me.Components.AddRange(sillArcs)
        Return True
    End Function

    ''' <SUMMARY>
    ''' Creates a quarter-ellipsoidal eyebrow shape in an ellipsoidally-arch-shaped opening.
    ''' </SUMMARY>
    Private Function GC_QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn() As Boolean
        Dim ellipseCenter As New PointD(Double.Epsilon, StartY)
        Dim cal2 As MathHelpers.EllipseCalculator
        Dim sillArcs As IList(Of RadiusComponent)
        ' Any facing other than Right gets the left-side centre here, but only Left passes the
        ' later Select, so the rest still return False.
        Select Case Facing
            Case FacingTypes.Right
                ellipseCenter.X = StartX + Width - Me.SubMajorAxis
            Case Else
                ellipseCenter.X = StartX + Me.SubMajorAxis
        End Select
        Dim cal1 As MathHelpers.EllipseCalculator = Nothing
        cal2 = Nothing
        sillArcs = GC_EllipseRadiusComponents(Me.SubMajorAxis, Me.SubMinorAxis, _
                                              Me.MinorRadius, ellipseCenter, _
                                              ComponentLocations.Sill, cal1)
        If sillArcs.Count <> 3 Then Return False
        Dim headArcs As IList(Of RadiusComponent) = _
            GC_EllipseRadiusComponents(Me.SubMajorAxis + Me.FaceDimension, _
                                       Me.SubMinorAxis + Me.FaceDimension, _
                                       Me.MinorRadius + Me.FaceDimension, _
                                       ellipseCenter, ComponentLocations.Head, cal2)
        If headArcs.Count <> 3 Then Return False
        Dim xDif As Double = Me.SubMajorAxis - Me.Width
        Select Case Facing
            Case FacingTypes.Left
                ' Unlike the quarter-arch version, only one outer head arc is removed, so two head
                ' arcs remain and the head follows the ellipse rather than a single arc.
                headArcs.RemoveAt(2)
                sillArcs.RemoveAt(0)
                headArcs.First.StartAngle = Math.PI - cal2.CalculateAngle(Me.SubMajorAxis).Item2
                headArcs.Last.EndAngle = Math.PI - cal2.CalculateAngle(xDif).Item2
                sillArcs.First.StartAngle = Math.PI - cal1.CalculateAngle(xDif).Item2
            Case FacingTypes.Right
                headArcs.RemoveAt(0)
                sillArcs.RemoveAt(2)
                headArcs.First.StartAngle = cal2.CalculateAngle(xDif).Item2
                headArcs.Last.EndAngle = cal2.CalculateAngle(Me.SubMajorAxis).Item2
                sillArcs.Last.EndAngle = cal1.CalculateAngle(xDif).Item2
            Case Else
                Return False
        End Select
        Me.Components.Add(New LineComponent(sillArcs.Last.EndPoint, headArcs.First.StartPoint, ComponentLocations.LeftSide))
        Me.Components.AddRange(headArcs)
        Me.Components.Add(New LineComponent(Me.Components.Last, sillArcs.First.StartPoint, ComponentLocations.RightSide))
        Me.Components.AddRange(sillArcs)
        Return True
    End Function


    ''' <summary>
    ''' Takes a radius curve for a sill, and recreates it for a head.  This is
    ''' used in arch-shapes where the head-radius is offset from the sill-radius.
    ''' </summary>
    Private Shared Function GetHeadArcFromSill(sill As RadiusComponent, offset As Double) As RadiusComponent
        ' The copy is marked Head before reversing. Reversing makes it run opposite to the sill so
        ' the outline stays continuous, and the radius then grows by offset about the same centre.
        Dim retvalue As New RadiusComponent(sill)
        retvalue.ComponentLocation = ComponentLocations.Head
        retvalue = retvalue.GenerateReverseLine
        retvalue.Radius += offset
        Return retvalue
    End Function

    ''' <SUMMARY>
    ''' Constructs an asymmetrical arch shaped opening with an asymmetrical arch-shaped component.
    ''' </SUMMARY>
    Private Function GC_AsymmetricalArchOutArchIn() As Boolean
        Dim rBool As Boolean = False
        ' If the opening has a degenerative width between the outside
        ' and inside edges, then the component headers will be swapped.
        Dim sillArc As New RadiusComponent(ComponentLocations.Head)
        Dim headArc As RadiusComponent
        ' These are the heights of the circle about (XAxis, YAxis) at the opening's right and left
        ' x positions. They are taken for Radius and for Radius+FaceDimension, so both arcs end on
        ' the same two vertical lines.
        Dim rChord As Double = DrawingHelpers.GetYValueFromCircle(StartX + Width, New PointD(XAxis, YAxis), Radius)
        Dim lChord As Double = DrawingHelpers.GetYValueFromCircle(StartX, New PointD(XAxis, YAxis), Radius)
        Dim rChordSill As Double = DrawingHelpers.GetYValueFromCircle(StartX + Width, _
                                                  New PointD(XAxis, YAxis), Radius + FaceDimension)
        Dim lChordSill As Double = DrawingHelpers.GetYValueFromCircle(StartX, _
                                                  New PointD(XAxis, YAxis), Radius + FaceDimension)


        ' The Radius arc carries the Sill location and the larger arc carries Head, as set below.
        headArc = New RadiusComponent(New PointD(StartX + Width, rChord), New PointD(StartX, lChord), Radius, False)
        sillArc = New RadiusComponent(New PointD(StartX + Width, rChordSill), _
                                      New PointD(StartX, lChordSill), _
                                      Radius + FaceDimension, False)
        ' The centre is forced only when both axes are non-zero; otherwise the centre found from
        ' the endpoints and radius is kept.
        If XAxis <> 0 AndAlso YAxis <> 0 Then
            sillArc.CenterPoint = New PointD(XAxis, YAxis)
            headArc.CenterPoint = New PointD(XAxis, YAxis)
        End If

        headArc.ComponentLocation = ComponentLocations.Sill
        sillArc.ComponentLocation = ComponentLocations.Head

        ' Walk order: left side from the inner arc's end up to the outer arc's end, the outer arc
        ' reversed so it runs left to right, down the right side, then the inner arc right to left
        ' back to the start.
        Me.oComponents.Add(New LineComponent(headArc.EndPoint, sillArc.EndPoint, ComponentLocations.LeftSide))
        Me.oComponents.Add(sillArc.GenerateReverseLine)
        Me.oComponents.Add(New LineComponent(sillArc.StartPoint, headArc.StartPoint, ComponentLocations.RightSide))
        Me.oComponents.Add(headArc)
        rBool = True
        Return rBool
    End Function

    ''' <SUMMARY>
    ''' Constructs an arch shaped opening with an arch-shaped component.
    ''' </SUMMARY>
    Private Function GC_ArchOutArchIn() As Boolean
        Dim rBool As Boolean = False
        Dim sillArc As New RadiusComponent(ComponentLocations.Head)
        Dim headArc As RadiusComponent

        ' The inner arc spans the opening from right to left at StartY, so its centre lies on the
        ' vertical through StartX+Width/2.
        headArc = New RadiusComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), Radius, False)
        sillArc.Radius = headArc.Radius + FaceDimension
        sillArc.CenterPoint = headArc.CenterPoint
        ' The outer concentric arc is cut where its x offset is ±Width/2, so its ends sit directly
        ' above the inner arc's ends. Width=10, Radius=10 and FaceDimension=2 give radius 12,
        ' start Acos(5/12) ≈ 1.141 and end ≈ 2.001 rad.
        sillArc.StartAngle = Math.Acos((Width / 2) / sillArc.Radius)
        sillArc.EndAngle = Math.PI - Math.Acos((Width / 2) / sillArc.Radius)
        headArc.ComponentLocation = ComponentLocations.Sill
        sillArc.ComponentLocation = ComponentLocations.Head

        Me.oComponents.Add(New LineComponent(headArc.EndPoint, sillArc.EndPoint, ComponentLocations.LeftSide))
        Me.oComponents.Add(sillArc.GenerateReverseLine)
        Me.oComponents.Add(New LineComponent(sillArc.StartPoint, headArc.StartPoint, ComponentLocations.RightSide))
        Me.oComponents.Add(headArc)
        rBool = True
        Return rBool
    End Function

    ''' <SUMMARY>
    ''' This constructs an arch shape outside with a rectangular shape inside the opening.
    ''' </SUMMARY>
    Private Function GC_ArchOutRectIn() As Boolean
        Dim rBool As Boolean = False

        ' The left side rises FaceDimension, the arch head spans the top, and a straight sill
        ' closes the shape at StartY.
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        Dim sillArc As New RadiusComponent(ComponentLocations.Head)

        ' The arc is built right to left and then reversed, so it runs left to right from the top
        ' of the left side.
        sillArc.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX, StartY + FaceDimension), Radius)
        sillArc = sillArc.GenerateReverseLine
        Me.oComponents.Add(sillArc)
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))
        rBool = True
        Return rBool
    End Function

    ''' <SUMMARY>
    ''' Constructs an arch-shaped opening with a rectangle inside. 
    ''' </SUMMARY>
    Private Function GC_RectOutArchIn() As Boolean
        Dim rBool As Boolean = False
        ' The arc runs from the right corner to the left corner at StartY. Added last without
        ' reversal, it closes the loop from the right side's end back to the start.
        Dim sillArc As New RadiusComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), Radius, False)
        sillArc.ComponentLocation = ComponentLocations.Sill
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.Head))
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Me.oComponents.Add(sillArc)
        rBool = True
        Return rBool
    End Function

    ''' <SUMMARY>
    ''' Constructs an inverted arch-shaped with an inverted-arch-shaped opening.
    ''' </SUMMARY>
    Private Function GC_InvArchOutInvArchIn() As Boolean
        Dim rBool As Boolean = False
        Dim iArc As New RadiusComponent(ComponentLocations.Head)
        Dim headArc As New RadiusComponent(ComponentLocations.Sill)
        Dim bSize As RectangleF

        ' The inner inverted arc spans StartX to StartX+Width at StartY.
        iArc.CalculateFromStartPointEndPointRadius(New PointD(StartX, StartY), New PointD(StartX + Width, StartY), Radius)
        ' A non-positive end angle is moved up by 2π so the arc's angles stay increasing across
        ' the wrap.
        If iArc.EndAngle <= 0 Then iArc.EndAngle += (Math.PI * 2)
        headArc.Radius = iArc.Radius + FaceDimension
        headArc.CenterPoint = iArc.CenterPoint
        ' The outer arc is concentric with radius+FaceDimension on the lower half of the circle (π
        ' to 2π). It is cut where its x offset is ±Width/2, so its ends line up under the inner
        ' arc's ends.
        headArc.StartAngle = (Math.PI) + (Math.Acos((Width / 2) / headArc.Radius))
        headArc.EndAngle = (Math.PI * 2) - (Math.Acos((Width / 2) / headArc.Radius))
        ' The outer arc's box is taken before the components are added; its Bottom gives the
        ' reference height for the shift below.
        bSize = headArc.GetRadiusBox
        Me.oComponents.Add(New LineComponent(headArc.StartPoint, iArc.StartPoint, ComponentLocations.LeftSide))
        Me.oComponents.Add(iArc)
        Me.oComponents.Add(New LineComponent(iArc.EndPoint, headArc.EndPoint, ComponentLocations.RightSide))
        Me.oComponents.Add(headArc.GenerateReverseLine)
        ' Every component in oComponents is shifted, not only the four just added, moving the box
        ' bottom to StartY.
        For Each oComp In Me.oComponents
            ' Need to translate the component down so that it starts at 0,0:
            oComp.Translate(New PointD(0, bSize.Bottom), New PointD(0, StartY))
        Next
        Return True
    End Function

    ''' <SUMMARY>
    ''' Constructs an inverted-arch shaped opening with an inverted-arch-shaped component.
    ''' </SUMMARY>
    Private Function GC_InvArchOutRectIn() As Boolean
        Dim rBool As Boolean = False
        Dim iArc As New RadiusComponent(ComponentLocations.Head)

        ' The arc spans the opening at StartY+FaceDimension, above the straight sill at StartY.
        iArc.CalculateFromStartPointEndPointRadius(New PointD(StartX, StartY + FaceDimension), New PointD(StartX + Width, StartY + FaceDimension), Radius)
        ' An exact half-circle sweep gets its end angle fixed at 2π so the arc covers the lower
        ' half; any other sweep keeps its computed angles.
        If Math.Abs(iArc.SweepAngle) = Math.PI Then
            iArc.EndAngle = Math.PI * 2
        End If
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        Me.oComponents.Add(iArc)
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Me.oComponents.Add(New LineComponent(Me.oComponents.Item(Me.oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))
        rBool = True
        Return rBool
    End Function

#End Region

End Class
