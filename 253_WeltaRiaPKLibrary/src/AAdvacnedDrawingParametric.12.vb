' Builds closed outlines for parametric shapes from line and arc components: two rectangles
' rounded with Radius arcs at head and sill (the second with ShortSide stretches), a half ellipse,
' and ellipse-based eyebrows and quarter ellipses. Each GC_ function reads the shape's
' measurements (StartX, StartY, Width, Height, Radius, ShortSide, XAxis, YAxis, MinorRadius,
' MajorRadius, Facing) and appends components to oComponents or Components in drawing order. The
' elliptical builders all take their arcs from GC_EllipseRadiusComponents, which turns an
' EllipseCalculator into a left, a top and a right arc that meet end to end. They then trim, drop
' or copy those arcs, join them with side and sill lines, and return False when the arcs cannot be
' built. Several closing lines start from the component added just before them, so the order of
' the Add calls defines the outline.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface
Imports ZALDETIA.Interface.SpecializedClasses
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports WeltaRia.PKLibrary.Extensions
Imports ZALDETIA.SharedLibrary.Extensions
Imports ZALDETIA.WindowClassLibrary.FormHelpers

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region " Member Variable Declarations "

#End Region

#Region " Advanced GC's "

    ''' <summary>
    ''' Draws a FaceDimension-high rectangle whose far end is rounded by one Radius arc at head
    ''' level and one at sill level, laid out according to Facing. HorizontalDistance is the
    ''' straight run before the arcs, Width - Radius; for example, Width 30 and Radius 5 give 25.
    ''' Facings other than Left, Back and Right add nothing but still return True.
    ''' </summary>
    Private Function GC_RectHalfCircleOutRectHalfCircleIn() As Boolean

        Dim bReturn As Boolean = False

        HorizontalDistance = Width - Radius 'Setting horizontal distance

        ' When the radius is effectively zero, or leaves no straight run, Radius is cleared and a
        ' default is requested through OnDefaultPropertyRequested. HorizontalDistance is then
        ' recomputed so that it matches whatever Radius holds after the request.
        If Radius <= 0.001 OrElse HorizontalDistance <= 0.001 Then
            Radius = 0.0
            OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
            HorizontalDistance = Width - Radius
        End If

        'Setting horisontal distance at start in case they change the radius after making the component
        HorizontalDistance = Width - Radius

        Dim rcP1 As PointD
        Dim rcP2 As PointD
        Dim head As LineComponent
        Dim rcHeadOut As RadiusComponent
        Dim sill As LineComponent
        Dim rcSillIn As RadiusComponent
        Dim cTemp As IComponent
        Dim head1 As LineComponent
        Dim rcRadius1 As RadiusComponent
        Dim sill1 As LineComponent
        Dim rcRadius11 As RadiusComponent

        ' For Left and Back, the head and sill lines run between StartX and StartX +
        ' HorizontalDistance at heights StartY + FaceDimension and StartY. The sill is built right
        ' to left so that the outline keeps one direction.
        Select Case Facing
            Case FacingTypes.Left, FacingTypes.Back
                rcP1 = New PointD(StartX, StartY + FaceDimension)
                rcP2 = New PointD(StartX + HorizontalDistance, StartY + FaceDimension)
                head = New LineComponent(rcP1, rcP2)

                rcP2 = New PointD(StartX + HorizontalDistance, StartY)
                rcP1 = New PointD(StartX, StartY)
                sill = New LineComponent(rcP2, rcP1)

                ' The left side is added first. The adds that follow go along the head, round the
                ' head arc, down the right side, round the sill arc and back along the sill.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))


                oComponents.Add(head)

                rcHeadOut = New RadiusComponent(ComponentLocations.Head)
                ' The head arc is calculated from the right edge, Radius above the head line, to
                ' the end of the head line; only the reversed copy returned by GenerateReverseLine
                ' is kept.
                rcHeadOut.CalculateFromStartPointEndPointRadius( _
                                                New PointD(StartX + Width, StartY + FaceDimension + Radius), _
                                                New PointD(StartX + HorizontalDistance, StartY + FaceDimension), Radius)
                rcHeadOut = rcHeadOut.GenerateReverseLine()
                Components.Add(rcHeadOut)

                ' The right side starts Radius above the head line and ends 2*Radius +
                ' FaceDimension below the Y of the reversed head arc's end point. The sill arc is
                ' calculated to that same point, so the two meet.
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension + Radius), New PointD(StartX + Width, rcHeadOut.EndPoint.Y - (Radius * 2) - FaceDimension), ComponentLocations.RightSide))

                rcSillIn = New RadiusComponent(ComponentLocations.Sill)
                rcSillIn.CalculateFromStartPointEndPointRadius( _
                                                New PointD(StartX + HorizontalDistance, StartY), _
                                                New PointD(StartX + Width, rcHeadOut.EndPoint.Y - (Radius * 2) - FaceDimension), Radius)
                rcSillIn = rcSillIn.GenerateReverseLine()


                oComponents.Add(rcSillIn)


                oComponents.Add(sill)

                ' Each item in Components is given a from/to pair that differs only in Y, by the
                ' absolute height of the sill arc's radius box, so the shift is vertical only.
                For Each cTemp In Components
                    cTemp.Translate(New PointD(0, StartY), New PointD(0, StartY + Math.Abs(rcSillIn.GetRadiusBox.Height)))
                Next


            ' Right facing mirrors the shape: the arcs sit at StartX, and the straight head and
            ' sill lines start at StartX + Radius and are raised by Radius. No translation is
            ' applied afterwards.
            Case FacingTypes.Right

                rcP1 = New PointD(StartX + Radius, StartY + FaceDimension + Radius)
                rcP2 = New PointD(StartX + Width, StartY + FaceDimension + Radius)
                head1 = New LineComponent(rcP1, rcP2)

                rcP1 = New PointD(StartX + Width, StartY + Radius)
                rcP2 = New PointD(StartX + Radius, StartY + Radius)
                sill1 = New LineComponent(rcP1, rcP2)
                rcRadius1 = New RadiusComponent(ComponentLocations.Head)

                ' The head arc runs between head1's left end and the top of the left side at
                ' StartY + FaceDimension + 2*Radius, and is kept in its reversed form.
                rcRadius1.CalculateFromStartPointEndPointRadius( _
                                                    New PointD(StartX + Radius, StartY + FaceDimension + Radius), _
                                                    New PointD(StartX, StartY + FaceDimension + (Radius * 2)), Radius)


                rcRadius1 = rcRadius1.GenerateReverseLine()
                ' The outline order is: the left side up to the head arc, head1 to StartX + Width,
                ' the right side down to StartY + Radius, sill1 back to StartX + Radius, and then
                ' the sill arc.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension + (Radius * 2)), ComponentLocations.LeftSide))
                Components.Add(rcRadius1)
                oComponents.Add(head1)
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + Radius + FaceDimension), New PointD(StartX + Width, StartY + Radius), ComponentLocations.RightSide))
                oComponents.Add(sill1)
                rcRadius11 = New RadiusComponent(ComponentLocations.Sill)

                ' The sill arc is set from a centre and angles rather than end points. Centred at
                ' (StartX, StartY + Radius), with angles taken from +X and Y up, angle 2*pi is
                ' (StartX + Radius, StartY + Radius), where sill1 ends. Angle 3*pi/2 is (StartX,
                ' StartY), where the left side begins.
                rcRadius11.CenterPoint = New PointD(StartX, StartY + Radius)
                rcRadius11.Radius = Radius
                rcRadius11.StartAngle = Math.PI * 2
                rcRadius11.EndAngle = Math.PI * 3 / 2

                oComponents.Add(rcRadius11)

        End Select
        bReturn = True

        Return bReturn

    End Function


    ''' <summary>
    ''' Uses the same layout as GC_RectHalfCircleOutRectHalfCircleIn, with a vertical ShortSide
    ''' stretch inserted between each straight line and its arc, tagged RightHead or RightSill. With
    ''' ShortSide 0 the stretches have zero length and the geometry equals the half-circle version.
    ''' </summary>
    Private Function GC_RectHalfOvalOutRectHalfOvalIn() As Boolean

        Dim bReturn As Boolean = False


        HorizontalDistance = Width - Radius 'Setting horizontal distance

        If Radius <= 0.001 OrElse HorizontalDistance <= 0.001 Then
            Radius = 0.0
            OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
            HorizontalDistance = Width - Radius
        End If

        Dim rcP1 As PointD
        Dim rcP2 As PointD
        Dim head As LineComponent
        Dim stretchHead As LineComponent
        Dim rcHeadOut As RadiusComponent
        Dim sill As LineComponent
        Dim stretchSill As LineComponent
        Dim rcSillIn As RadiusComponent
        Dim cTemp As IComponent
        Dim head1 As LineComponent
        Dim stretchHead1 As LineComponent
        Dim rcRadius1 As RadiusComponent
        Dim sill1 As LineComponent
        Dim stretchSill1 As LineComponent
        Dim rcRadius11 As RadiusComponent

        Select Case Facing
            Case FacingTypes.Left, FacingTypes.Back

                rcP1 = New PointD(StartX, StartY + FaceDimension)
                rcP2 = New PointD(StartX + HorizontalDistance, StartY + FaceDimension)
                head = New LineComponent(rcP1, rcP2)

                ' The stretches sit at StartX + HorizontalDistance. stretchHead rises ShortSide
                ' above the head line, and stretchSill comes up from ShortSide below StartY, so
                ' the head arc starts at StartY + FaceDimension + ShortSide and the sill arc at
                ' StartY - ShortSide.
                rcP2 = New PointD(StartX + HorizontalDistance, StartY + FaceDimension)
                rcP1 = New PointD(StartX + HorizontalDistance, StartY + FaceDimension + ShortSide)
                stretchHead = New LineComponent(rcP2, rcP1)
                stretchHead.ComponentLocation = ComponentLocations.RightHead


                rcP2 = New PointD(StartX + HorizontalDistance, StartY)
                rcP1 = New PointD(StartX, StartY)
                sill = New LineComponent(rcP2, rcP1)

                rcP2 = New PointD(StartX + HorizontalDistance, StartY - ShortSide)
                rcP1 = New PointD(StartX + HorizontalDistance, StartY)
                stretchSill = New LineComponent(rcP2, rcP1)
                stretchSill.ComponentLocation = ComponentLocations.RightSill


                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
                oComponents.Add(head)
                oComponents.Add(stretchHead)

                rcHeadOut = New RadiusComponent(ComponentLocations.Head)
                rcHeadOut.CalculateFromStartPointEndPointRadius( _
                                                New PointD(StartX + Width, StartY + FaceDimension + ShortSide + Radius), _
                                                New PointD(StartX + HorizontalDistance, StartY + FaceDimension + ShortSide), Radius)
                rcHeadOut = rcHeadOut.GenerateReverseLine()
                Components.Add(rcHeadOut)


                ' The right side ends 2*Radius + FaceDimension + 2*ShortSide below the Y of the
                ' reversed head arc's end point, and the sill arc is calculated to the same point.
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension + ShortSide + Radius), New PointD(StartX + Width, rcHeadOut.EndPoint.Y - (Radius * 2) - FaceDimension - (ShortSide * 2)), ComponentLocations.RightSide))

                rcSillIn = New RadiusComponent(ComponentLocations.Sill)
                rcSillIn.CalculateFromStartPointEndPointRadius( _
                                                New PointD(StartX + HorizontalDistance, StartY - ShortSide), _
                                                New PointD(StartX + Width, rcHeadOut.EndPoint.Y - (Radius * 2) - FaceDimension - (ShortSide * 2)), Radius)
                rcSillIn = rcSillIn.GenerateReverseLine()


                oComponents.Add(rcSillIn)

                oComponents.Add(stretchSill)

                oComponents.Add(sill)

                ' The vertical shift adds ShortSide to the sill arc's box height, which covers the
                ' sill stretch hanging below StartY.
                For Each cTemp In Components
                    cTemp.Translate(New PointD(0, StartY), New PointD(0, StartY + Math.Abs(rcSillIn.GetRadiusBox.Height) + ShortSide))
                Next

            Case FacingTypes.Right

                'first we build the stretches
                rcP1 = New PointD(StartX + Radius, StartY + FaceDimension + Radius + ShortSide)
                ' Everything above the sill arc is raised by ShortSide. stretchHead1 drops
                ' ShortSide from the head arc's end to head1, and stretchSill1 drops ShortSide
                ' from sill1's end to StartY + Radius.
                rcP2 = New PointD(StartX + Width, StartY + FaceDimension + Radius + ShortSide)
                head1 = New LineComponent(rcP1, rcP2)

                rcP1 = New PointD(StartX + Radius, StartY + FaceDimension + Radius + (ShortSide * 2))
                rcP2 = New PointD(StartX + Radius, StartY + FaceDimension + Radius + ShortSide)
                stretchHead1 = New LineComponent(rcP1, rcP2)
                stretchHead1.ComponentLocation = ComponentLocations.RightHead

                rcP1 = New PointD(StartX + Width, StartY + Radius + ShortSide)
                rcP2 = New PointD(StartX + Radius, StartY + Radius + ShortSide)
                sill1 = New LineComponent(rcP1, rcP2)

                rcP1 = New PointD(StartX + Radius, StartY + Radius + ShortSide)
                rcP2 = New PointD(StartX + Radius, StartY + Radius)
                stretchSill1 = New LineComponent(rcP1, rcP2)
                stretchSill1.ComponentLocation = ComponentLocations.RightSill


                ' The left side is FaceDimension + 2*Radius + 2*ShortSide tall, matching the head
                ' arc's end. For example, FaceDimension 20, Radius 5 and ShortSide 3 reach StartY
                ' + 36.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension + (Radius * 2) + (ShortSide * 2)), ComponentLocations.LeftSide))
                rcRadius1 = New RadiusComponent(ComponentLocations.Head)


                rcRadius1.CalculateFromStartPointEndPointRadius( _
                                                New PointD(StartX + Radius, StartY + FaceDimension + Radius + (ShortSide * 2)), _
                                                New PointD(StartX, StartY + FaceDimension + (Radius * 2) + (ShortSide * 2)), Radius)


                rcRadius1 = rcRadius1.GenerateReverseLine()
                Components.Add(rcRadius1)

                oComponents.Add(stretchHead1)
                oComponents.Add(head1)
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension + ShortSide + Radius), New PointD(StartX + Width, StartY + Radius + ShortSide), ComponentLocations.RightSide))
                oComponents.Add(sill1)
                oComponents.Add(stretchSill1)
                rcRadius11 = New RadiusComponent(ComponentLocations.Sill)

                ' As in the half-circle version, this quarter arc runs from (StartX + Radius,
                ' StartY + Radius) to (StartX, StartY) without ShortSide, because stretchSill1
                ' already ends at StartY + Radius.
                rcRadius11.CenterPoint = New PointD(StartX, StartY + Radius)
                rcRadius11.Radius = Radius
                rcRadius11.StartAngle = Math.PI * 2
                rcRadius11.EndAngle = Math.PI * 3 / 2

                oComponents.Add(rcRadius11)

        End Select
        bReturn = True

        Return bReturn

    End Function

#Region " Elliptical Functions "


    ''' <summary>
    ''' This is a generic function which will generate the special 3 radius components for an elipse
    ''' </summary>
    ''' <param name="subWidthAxis">Sub width axis</param>
    ''' <param name="subHeightAxis">Sub height axis</param>
    ''' <param name="xAxisArcRadius">arch radius of sub ellipse</param>
    ''' <param name="centerPoint">Center point of the original ellipse</param>
    ''' <param name="location">Component location (i.e. head, sill, etc.)</param>
    ''' <returns>IList(of RadiusComponent)  of radius components or empty list if incorrect arguments are passed</returns>
    ''' <remarks>The list will contain the 3 radius components required to connect the ellipse. In case of failure empty list is returned</remarks>
    Private Shared Function GC_EllipseRadiusComponents(ByVal subWidthAxis As Double, ByVal subHeightAxis As Double, _
                                                       ByVal xAxisArcRadius As Double, _
                                                       ByVal centerPoint As PointD, ByVal location As ComponentLocations, _
                                                       Optional ByRef calc As SharedLibrary.MathHelpers.EllipseCalculator = Nothing) As IList(Of RadiusComponent)

        ' A calculator is built only when the caller passed none or an invalid one. Because the
        ' parameter is ByRef, the new calculator is handed back to the caller.
        If calc Is Nothing OrElse Not calc.IsValid Then  'not valid calc or none
            calc = New SharedLibrary.MathHelpers.EllipseCalculator(subWidthAxis, subHeightAxis, xAxisArcRadius, False)
        End If


        Return GC_EllipseRadiusComponents(calc, centerPoint, location)
    End Function

    ''' <summary>
    ''' Builds three arcs: a left arc of XAxisRadius starting at the leftmost point, centerPoint.X -
    ''' SubXAxis; a top arc of YAxisRadius centred on the vertical axis; and a mirrored right arc
    ''' ending at centerPoint.X + SubXAxis. The list is empty when the calculator is invalid, the
    ''' arcs do not meet, or location is neither Head nor Sill.
    ''' </summary>
    Private Shared Function GC_EllipseRadiusComponents(ByVal calc As SharedLibrary.MathHelpers.EllipseCalculator, ByVal centerPoint As PointD, _
                                                       ByVal location As ComponentLocations) As IList(Of RadiusComponent)

        Dim res As New List(Of RadiusComponent)(3)
        If Not calc.IsValid Then Return res
        Dim r, r1, r2 As RadiusComponent
        r = New RadiusComponent(location)
        ' The centre sits XAxisRadius inside the left extreme so that angle pi lands on that
        ' extreme. For example, centre X 50, SubXAxis 20 and XAxisRadius 6 put the arc's centre at
        ' 36 and its start at 30.
        r.CenterPoint = New PointD(centerPoint.X + calc.XAxisRadius - calc.SubXAxis, _
                                 centerPoint.Y)
        r.Radius = calc.XAxisRadius
        r.StartAngle = Math.PI
        r.EndAngle = Math.PI - calc.XAxisAngle
        r1 = r

        'Right X-axis radius
        r = New RadiusComponent(location)
        ' This mirrors the left arc: with the same numbers the centre is at 50 + 20 - 6 = 64, and
        ' the sweep from XAxisAngle to 0 ends at 70.
        r.CenterPoint = New PointD(centerPoint.X + calc.SubXAxis - calc.XAxisRadius, centerPoint.Y)
        r.Radius = calc.XAxisRadius
        r.StartAngle = calc.XAxisAngle
        r.EndAngle = 0
        r2 = r

        r = New RadiusComponent(location)
        ' The top arc's centre is YAxisRadius below the sub-ellipse's top, so its highest point is
        ' at centerPoint.Y + SubYAxis. Its angles are copied from the side arcs, so wherever the
        ' points coincide the arcs share a tangent.
        r.CenterPoint = New PointD(centerPoint.X, centerPoint.Y + calc.SubYAxis - calc.YAxisRadius)
        r.Radius = calc.YAxisRadius
        r.StartAngle = r1.EndAngle
        r.EndAngle = r2.StartAngle

        ' The arcs are accepted only if their end points match under PointsAreEqual and their
        ' angles differ by at most 0.0001. Any mismatch leaves the result empty.
        Dim isValid = True
        If Not SharedLibrary.MathHelpers.PointsAreEqual(r1.EndPoint, r.StartPoint) Then
            isValid = False
        End If
        If Not SharedLibrary.MathHelpers.PointsAreEqual(r2.StartPoint, r.EndPoint) Then
            isValid = False
        End If
        If Math.Abs(r1.EndAngle - r.StartAngle) > 0.0001 Then
            isValid = False
        End If
        If Math.Abs(r2.StartAngle - r.EndAngle) > 0.0001 Then
            isValid = False
        End If
        If isValid Then
            ' Head order is left, top, right. Sill reverses each arc and lists them right to left:
            ' atemp(0) is the reversed right arc and atemp(2) the reversed left arc.
            Select Case location
                Case ComponentLocations.Head
                    res.AddRange(New RadiusComponent() {r1, r, r2})
                Case ComponentLocations.Sill
                    r2 = r2.GenerateReverseLine
                    r = r.GenerateReverseLine
                    r1 = r1.GenerateReverseLine
                    res.AddRange(New RadiusComponent() {r2, r, r1})
            End Select
        End If
        Return res
    End Function
    Private Function GC_Ellipse() As Boolean
        Dim bRes As Boolean = True

        ' The half ellipse spans Width, with its centre on the base line at StartX + Width/2, and
        ' rises Height above StartY. The sill closes from the last arc back to (StartX, StartY).
        ' For example, Width 60 gives a centre at StartX + 30 and a span from StartX to StartX +
        ' 60.
        Dim ww As Double = Width / 2
        Dim ss As Double = Height
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(ww, ss, MinorRadius, _
                                                                            New PointD(StartX + ww, StartY), ComponentLocations.Head)
        If atemp.Count = 3 Then
            oComponents.AddRange(atemp)
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))
        Else
            bRes = False
        End If
        Return bRes
    End Function

    Private Function GC_ExtendedEllipse() As Boolean
        Dim bRes As Boolean = True

        Dim ww As Double = Width / 2
        ' The ellipse sits on vertical sides ShortSide tall, so its height is Height - ShortSide
        ' and its centre is at StartY + ShortSide. For example, Width 40, Height 30 and ShortSide
        ' 10 give half-axes of 20 and 20, spanning StartY + 10 to StartY + 30.
        Dim ss As Double = Height - ShortSide
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(ww, ss, MinorRadius, _
                                                                            New PointD(StartX + ww, StartY + Height - ss), ComponentLocations.Head)
        If atemp.Count = 3 Then
            ' The outline order is: the left side up to the first arc, the three arcs, the right
            ' side down to (StartX + Width, StartY), and the sill back to the origin.
            oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
            oComponents.AddRange(atemp)
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))
        Else
            bRes = False
        End If
        Return bRes
    End Function

    Private Function GC_ExtendedAsymmetricalElliptical3ArcEyebrow() As Boolean


        ' The half-axes come from EllipseCalculator's helpers, with the centre at (XAxis, StartY +
        ' ShortSide). The arcs are requested as Sill, so they arrive reversed and ordered right to
        ' left.
        Dim ww As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, 0)
        Dim ss As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(ww, ss, MinorRadius, _
                                                                            New PointD(XAxis, StartY + ShortSide), ComponentLocations.Sill)
        If atemp.Count <> 3 Then Return False
        Dim sideV As Double
        ' negativeOffset is True when the sub-ellipse's left extreme, XAxis - ww, lies left of
        ' StartX, and sideV is then that overhang. For example, StartX 0, XAxis 15 and ww 20 give
        ' 5. Otherwise sideV is how far 2*ww exceeds Width.
        Dim negativeOffset = XAxis - StartX < ww
        If negativeOffset Then
            sideV = ww - (XAxis - StartX)
            'Else if neg = False it means that the sub radius starts from the center
        Else
            sideV = (ww * 2) - Width
        End If
        ' endp is the angle on a MinorRadius circle at the point sideV in from its outermost
        ' point. For example, MinorRadius 10 and sideV 5 give acos(0.5) = pi/3. When sideV exceeds
        ' 2*MinorRadius, the argument falls below -1 and Math.Acos returns NaN.
        Dim endp As Double = Math.Acos((MinorRadius - sideV) / MinorRadius)
        ' Only one end arc is lengthened by endp: atemp(0)'s StartAngle when negativeOffset is
        ' True, and atemp(2)'s EndAngle otherwise.
        If negativeOffset Then
            Dim head = atemp(0)
            head.StartAngle -= endp
        Else
            Dim head = atemp(2)
            head.EndAngle += endp
        End If
        ' The left side runs from (StartX, StartY) to the first arc's start. The sill closes to
        ' Components(0).StartPoint, which is this left side only when Components was empty on
        ' entry.
        Components.Add(New LineComponent(New PointD(StartX, StartY), atemp(0).StartPoint, ComponentLocations.LeftSide))
        Components.AddRange(atemp)
        Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
        Return True
    End Function


    ''' <summary>
    ''' Uses the same sub-ellipse as the three-arc eyebrow but keeps only two arcs: the top arc is
    ''' cut at the shape's edge and the end arc on that side is dropped.
    ''' </summary>
    Private Function GC_ExtendedAsymmetricalElliptical2ArcEyebrow() As Boolean

        Dim ww As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, 0)
        Dim ss As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(ww, ss, MinorRadius, _
                                                                            New PointD(XAxis, StartY + ShortSide), ComponentLocations.Sill)
        If atemp.Count <> 3 Then Return False
        Dim sideV As Double
        Dim negativeOffset = XAxis - StartX < ww
        If negativeOffset Then
            sideV = ww - (XAxis - StartX)
            'Else if neg = False it means that the sub radius starts from the center
        Else
            sideV = (ww * 2) - Width
        End If
        ' endp is measured on the top arc, which is centred at XAxis. When negativeOffset is True,
        ' ww - sideV equals XAxis - StartX, so angle pi - endp puts that end of the arc at x =
        ' StartX. Otherwise angle endp lies at x = XAxis + Width - ww.
        Dim endp As Double = Math.Acos((ww - sideV) / atemp(1).Radius)
        ' When negativeOffset is True, atemp(0) is dropped and the outline keeps the cut top arc
        ' and atemp(2). Otherwise atemp(2) is dropped.
        If negativeOffset Then
            atemp(1).StartAngle = Math.PI - endp
            atemp = New List(Of RadiusComponent)(New RadiusComponent() {atemp(1), atemp(2)})
        Else
            atemp(1).EndAngle = endp
            atemp = New List(Of RadiusComponent)(New RadiusComponent() {atemp(0), atemp(1)})
        End If

        Components.Add(New LineComponent(New PointD(StartX, StartY), atemp(0).StartPoint, ComponentLocations.LeftSide))
        Components.AddRange(atemp)
        Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
        Return True
    End Function

    Private Function GC_ExtendedPartialElliptical3ArcEyebrow() As Boolean

        ' sy is taken first and sx is derived from it, with the centre at (XAxis, YAxis). The
        ' shape is rejected when the top arc's radius exceeds MajorRadius by more than 0.001.
        Dim sy As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        Dim sx As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, sy)
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(sx, sy, MinorRadius, _
                                                                            New PointD(XAxis, YAxis), ComponentLocations.Sill)
        If atemp.Count <> 3 Then Return False
        If atemp(1).Radius > MajorRadius + 0.001 Then
            Return False
        End If

        Dim start, sideV As Double
        ' sideV is how far the sub-ellipse passes StartX on the left, and start is how far it
        ' passes StartX + Width on the right, since 2*sx - Width - sideV = (XAxis + sx) - (StartX
        ' + Width). For example, StartX 0, Width 100, XAxis 50 and sx 55 give 5 and 5.
        sideV = (sx - (XAxis - StartX))
        start = (sx * 2) - Width - sideV


        ' Each end arc is lengthened by the MinorRadius angle for its own overhang. For example,
        ' MinorRadius 10 with an overhang of 5 adds pi/3.
        Dim current = atemp(0)
        current.StartAngle -= Math.Acos((MinorRadius - sideV) / MinorRadius)

        current = atemp(2)
        current.EndAngle += Math.Acos((MinorRadius - start) / MinorRadius)

        Components.Add(New LineComponent(New PointD(StartX, StartY), atemp(0).StartPoint, ComponentLocations.LeftSide))
        Components.AddRange(atemp)
        Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
        Return True
    End Function
    ''' <summary>
    ''' Keeps the end arc on the side with the smaller overhang and cuts the top arc on the other
    ''' side, using an angle derived from MajorRadius.
    ''' </summary>
    Private Function GC_ExtendedPartialElliptical2ArcEyebrow() As Boolean

        Dim sy As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        Dim sx As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, sy)
        Dim atemp As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(sx, sy, MinorRadius, _
                                                                            New PointD(XAxis, YAxis), ComponentLocations.Sill)
        If atemp.Count <> 3 Then Return False
        If atemp(1).Radius > MajorRadius + 0.001 Then
            Return False
        End If

        Dim start, sideV As Double
        sideV = (sx - (XAxis - StartX))
        start = (sx * 2) - Width - sideV
        Dim current As RadiusComponent

        ' When sideV is the smaller overhang, atemp(0) is lengthened, the top arc ends at acos((sx
        ' - start)/MajorRadius) and atemp(2) is dropped. Ties go to the Else branch, which mirrors
        ' this using sideV and keeps atemp(1) and atemp(2).
        If sideV < start Then
            current = atemp(0)
            current.StartAngle -= Math.Acos((MinorRadius - sideV) / MinorRadius)
            atemp(1).EndAngle = Math.Acos((sx - start) / MajorRadius)
            atemp = New List(Of RadiusComponent)(New RadiusComponent() {atemp(0), atemp(1)})
        Else
            atemp(1).StartAngle = Math.PI - Math.Acos((sx - sideV) / MajorRadius)
            current = atemp(2)
            current.EndAngle += Math.Acos((MinorRadius - start) / MinorRadius)
            atemp = New List(Of RadiusComponent)(New RadiusComponent() {atemp(1), atemp(2)})
        End If

        ' The closing sequence matches the other eyebrows. The sill returns to
        ' Components(0).StartPoint, so this outline closes correctly only if Components was empty
        ' on entry.
        Components.Add(New LineComponent(New PointD(StartX, StartY), atemp(0).StartPoint, ComponentLocations.LeftSide))
        Components.AddRange(atemp)
        Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
        Return True
    End Function

    ''' <summary>
    ''' Uses a sub-ellipse with half-axes Width and Height, centred on the base line at StartX, or
    ''' at EndX when facing Left. Only the half on one side of the peak is kept.
    ''' </summary>
    Private Function GC_QuarterEllipse() As Boolean
        Dim bRes As Boolean = True

        Dim ww As Double = Width
        Dim ss As Double = Height
        Dim atemp As IList(Of RadiusComponent)
        Dim xpos As Double = StartX
        If Facing = FacingTypes.Left Then
            xpos = EndX
        End If
        atemp = GC_EllipseRadiusComponents(ww, ss, MinorRadius, _
                                                                            New PointD(xpos, StartY), ComponentLocations.Head)
        If atemp.Count = 3 Then
            Dim r As RadiusComponent
            Select Case Facing
                Case FacingTypes.Right
                    ' For Right facing, a copy of the top arc restarts at pi/2, the peak above
                    ' StartX, and the right arc descends to StartX + Width. The left side rises to
                    ' the copy's start, and the sill closes to Components(0).StartPoint.
                    r = New RadiusComponent(atemp(1))
                    r.StartAngle = Math.PI / 2
                    Components.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, r.StartPoint.Y), ComponentLocations.LeftSide))
                    Components.Add(r)
                    Components.Add(atemp(2))
                    Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
                Case FacingTypes.Left
                    ' For Left facing, the left arc rises from EndX - Width and the top arc copy
                    ' stops at the peak above EndX. A right side then drops to (StartX + Width,
                    ' StartY). Facings other than Right and Left return False.
                    r = New RadiusComponent(atemp(1))
                    r.EndAngle = Math.PI / 2
                    Components.Add(atemp(0))
                    Components.Add(r)
                    Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                    Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill))
                Case Else
                    bRes = False
            End Select

        Else
            bRes = False
        End If
        Return bRes
    End Function


#End Region

#End Region

End Class
