' Builds the drawing components, made of straight LineComponent segments and RadiusComponent arcs,
' for several fixed profile shapes. Each GC_ function reads the shared shape properties (StartX,
' StartY, Width, FaceDimension, Height, Radius, HorizontalDistance and Facing) and appends its
' pieces to the instance's component collection in the order the outline is traced. Where the
' dimensions cannot form the shape, some functions call OnDefaultPropertyRequested or reset a
' property before drawing. Each returns True when it has added its outline and False when it has
' added nothing.
Imports WeltaRia

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP

#Region " GenerateComponents() Methods: Exact View Hanler "

#Region " Exact Type Handlers "

#Region " GC_HalfOgeeOutRectIn() "

    ''' <summary>
    ''' Draws two tangent arcs of Radius joined by straight sides and a sill. dOffsetX1 is the
    ''' vertical gap between the two arc centres that puts them exactly 2·Radius apart across the
    ''' Width: sqrt((2R)² − Width²). For example, Radius 5 and Width 8 give Asin(0.8) ≈ 0.927, Cos ≈
    ''' 0.6, and 0.6·10 = 6. The centres are then (8, 6) apart, which is a distance of 10 = 2R, so
    ''' both arcs of radius 5 meet at the midpoint between the centres.
    ''' </summary>
    Private Function GC_HalfOgeeOutRectIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        'First chamfer offset
        Dim dOffsetX1 As Double = Math.Cos(Math.Asin(Width / (Radius + Radius))) * (Radius + Radius)

        'Check for NaN result and request missing parameter
        If Double.IsNaN(dOffsetX1) Then
            ' Asin returns NaN when Width exceeds 2·Radius, so a default Radius is requested and
            ' the offset is computed again from whatever Radius holds afterwards. If it is still
            ' NaN, the function returns False before anything is added.
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
            dOffsetX1 = Math.Cos(Math.Asin(Width / (Radius + Radius))) * (Radius + Radius)
        End If

        'Check for NaN result and return failure
        If Double.IsNaN(dOffsetX1) Then Return False

        Dim oVectorStartHalfCircle As VectorComponent
        Dim oVectorEndHalfCircle As VectorComponent
        Dim oHalfOgeeTopStartPoint As PointD
        Dim oHalfOgeeTopEndPoint As PointD
        Dim oHalfOgeeBottomStartPoint As PointD
        Dim oHalfOgeeBottomEndPoint As PointD
        Dim oTopHalfCircle As RadiusComponent
        Dim oBottomHalfCircle As RadiusComponent
        Dim dDirectionVectorStartHalfCircleTop As Double
        Dim dDirectionVectorEndHalfCircleTop As Double
        Dim dDirectionVectorStartHalfCircleBottom As Double
        Dim dDirectionVectorEndHalfCircleBottom As Double

        ' Only the Out and In facings draw anything. With any other value, bIsSuccess stays False
        ' and no component is added.
        Select Case Facing
            Case WeltaRia.FacingTypes.Out

                ' For Out, the first arc centre sits on the left edge, Radius above the face
                ' height, and the second sits on the right edge, dOffsetX1 lower. In the worked
                ' example (FaceDimension 0), these are (StartX, StartY+5) and (StartX+8,
                ' StartY−1).
                oHalfOgeeTopEndPoint = New PointD With {.X = StartX, .Y = StartY + FaceDimension + Radius}
                oHalfOgeeTopStartPoint = New PointD With {.X = StartX + Width, .Y = oHalfOgeeTopEndPoint.Y - dOffsetX1}

                ' The direction from the first centre to the second is where the first arc ends.
                ' Adding π gives the opposite direction, which is where the second arc starts, so
                ' both arcs end and begin on the shared midpoint.
                oVectorStartHalfCircle = New VectorComponent()
                oVectorStartHalfCircle.GenerateFromStartPointEndPoint(oHalfOgeeTopEndPoint, oHalfOgeeTopStartPoint)
                dDirectionVectorStartHalfCircleTop = oVectorStartHalfCircle.AbsoluteDirection
                oVectorStartHalfCircle.Direction += Math.PI
                dDirectionVectorEndHalfCircleTop = oVectorStartHalfCircle.AbsoluteDirection

                ' This pair repeats the top pair one FaceDimension lower. Its directions are
                ' computed the same way, but the arcs below are built only from the top pair.
                oHalfOgeeBottomEndPoint = New PointD With {.X = StartX, .Y = StartY + Radius}
                oHalfOgeeBottomStartPoint = New PointD With {.X = StartX + Width, .Y = oHalfOgeeBottomEndPoint.Y - dOffsetX1}

                oVectorStartHalfCircle = New VectorComponent()
                oVectorStartHalfCircle.GenerateFromStartPointEndPoint(oHalfOgeeBottomEndPoint, oHalfOgeeBottomStartPoint)
                dDirectionVectorStartHalfCircleBottom = oVectorStartHalfCircle.AbsoluteDirection
                oVectorStartHalfCircle.Direction += Math.PI
                dDirectionVectorEndHalfCircleBottom = oVectorStartHalfCircle.AbsoluteDirection

                ' The first arc runs from 3π/2 (straight below its centre, at StartY+FaceDimension
                ' on the left edge) to the connecting direction. The second runs from the reversed
                ' direction up to π/2 above its own centre.
                oTopHalfCircle = New RadiusComponent(Radius, oHalfOgeeTopEndPoint, 3 / 2 * Math.PI, dDirectionVectorStartHalfCircleTop, ComponentLocations.LeftHead)
                oBottomHalfCircle = New RadiusComponent(Radius, oHalfOgeeTopStartPoint, dDirectionVectorEndHalfCircleTop, 1 / 2 * Math.PI, ComponentLocations.RightHead)

                ' The outline is added counter-clockwise from the bottom-left corner: left side up
                ' to the first arc, the two arcs, right side down, then the sill back to the
                ' start.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), oTopHalfCircle.StartPoint, ComponentLocations.LeftSide, False))
                oComponents.Add(oTopHalfCircle)
                oComponents.Add(oBottomHalfCircle)
                oComponents.Add(New LineComponent(oBottomHalfCircle.EndPoint, New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill, False))

                'Set boolean for successful GenerateComponents() exit.
                bIsSuccess = True

            Case WeltaRia.FacingTypes.In

                ' The In facing mirrors the Out case. The Radius-high centre moves to the right
                ' edge, the lower centre moves to the left edge, and the vector now runs from
                ' right to left.
                oHalfOgeeTopEndPoint = New PointD With {.X = StartX + Width, .Y = StartY + FaceDimension + Radius}
                oHalfOgeeTopStartPoint = New PointD With {.X = StartX, .Y = oHalfOgeeTopEndPoint.Y - dOffsetX1}

                oVectorEndHalfCircle = New VectorComponent()
                oVectorEndHalfCircle.GenerateFromStartPointEndPoint(oHalfOgeeTopEndPoint, oHalfOgeeTopStartPoint)
                dDirectionVectorEndHalfCircleTop = oVectorEndHalfCircle.AbsoluteDirection
                oVectorEndHalfCircle.Direction += Math.PI
                dDirectionVectorStartHalfCircleTop = oVectorEndHalfCircle.AbsoluteDirection

                oHalfOgeeBottomEndPoint = New PointD With {.X = StartX + Width, .Y = StartY + Radius}
                oHalfOgeeBottomStartPoint = New PointD With {.X = StartX, .Y = oHalfOgeeBottomEndPoint.Y - dOffsetX1}

                oVectorEndHalfCircle = New VectorComponent()
                oVectorEndHalfCircle.GenerateFromStartPointEndPoint(oHalfOgeeBottomEndPoint, oHalfOgeeBottomStartPoint)
                dDirectionVectorEndHalfCircleBottom = oVectorEndHalfCircle.AbsoluteDirection
                oVectorEndHalfCircle.Direction += Math.PI
                dDirectionVectorStartHalfCircleBottom = oVectorEndHalfCircle.AbsoluteDirection

                ' The start and end roles swap with the mirroring. The left arc starts at π/2 and
                ' ends on the reversed connecting direction, and the right arc starts on the
                ' forward direction and ends at 3π/2.
                oTopHalfCircle = New RadiusComponent(Radius, oHalfOgeeTopStartPoint, 1 / 2 * Math.PI, dDirectionVectorStartHalfCircleTop, ComponentLocations.LeftHead)
                oBottomHalfCircle = New RadiusComponent(Radius, oHalfOgeeTopEndPoint, dDirectionVectorEndHalfCircleTop, 3 / 2 * Math.PI, ComponentLocations.RightHead)

                oComponents.Add(New LineComponent(New PointD(StartX, StartY), oTopHalfCircle.StartPoint, ComponentLocations.LeftSide, False))
                oComponents.Add(oTopHalfCircle)
                oComponents.Add(oBottomHalfCircle)
                oComponents.Add(New LineComponent(oBottomHalfCircle.EndPoint, New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill, False))

                'Set boolean for successful GenerateComponents() exit.
                bIsSuccess = True
        End Select

        Return bIsSuccess

    End Function

#End Region

#Region " GC_FrenchOgeeOutFrenchOgeeIn() - Add 2 French Ogees "

    ''' <summary>
    ''' Draws a head and a sill that are each two uniform curves spanning the Width, with straight
    ''' sides joining them. The sill curves are reversed and then drawn backwards so the outline
    ''' stays continuous.
    ''' </summary>
    Private Function GC_FrenchOgeeOutFrenchOgeeIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False
        Dim bIsClockWise As Boolean = True
        Dim bHead As Boolean = True
        Dim iCurveElementCount As Integer = 2
        Dim oCurveList As RadiusComponent()
        Dim oCurveList2 As RadiusComponent()

        ' Out traces the curves counter-clockwise and In traces them clockwise. Both lists use the
        ' same setting, so the head and sill curves bulge the same way.
        Select Case Me.Facing
            Case WeltaRia.FacingTypes.Out
                bIsClockWise = False
            Case WeltaRia.FacingTypes.In
                bIsClockWise = True
        End Select

        ' Both lists are generated along horizontal chords of length Width, the head at
        ' StartY+FaceDimension and the sill at StartY. iCurveElementCount must be at least 2,
        ' because the loops below read element index 1.
        oCurveList = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(StartX, StartY + FaceDimension), New PointD(StartX + Width, StartY + FaceDimension), False), iCurveElementCount, 0, bIsClockWise)
        oCurveList2 = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Width, StartY), False), iCurveElementCount, 0, bIsClockWise)

        ' After reversal, element 0 is the rightmost sill curve and the last element is the
        ' leftmost one. The side lines below rely on this order.
        Array.Reverse(oCurveList2)

        ' Each curve is raised by the height of the radius box of sill element 1. Translating an
        ' element does not change its box height, so the shift is the same on every pass, even
        ' though element 1 itself moves during the first loop.
        For Each oElement As IComponent In oCurveList2
            'This window should alwasy be rect out rect in and the frequency should be consistent.
            'No need to worry about the startpoint.Y above the height being different.
            oElement.Translate(oElement.StartPoint, New PointD(oElement.StartPoint.X, oElement.StartPoint.Y + (oCurveList2(1).GetRadiusBox().Top - oCurveList2(1).GetRadiusBox().Bottom)))
        Next

        For Each oElement As IComponent In oCurveList
            'Vertical alignment!
            'So this should always right.
            oElement.Translate(oElement.StartPoint, New PointD(oElement.StartPoint.X, oElement.StartPoint.Y + (oCurveList2(1).GetRadiusBox().Top - oCurveList2(1).GetRadiusBox().Bottom)))
        Next

        ' The left side joins the start of the leftmost sill curve to the start of the first head
        ' curve.
        oComponents.Add(New LineComponent(oCurveList2(oCurveList2.Length - 1).StartPoint, oCurveList(0).StartPoint, ComponentLocations.LeftSide, False))
        For Each oCurve As RadiusComponent In oCurveList
            oCurve.ComponentLocation = ComponentLocations.Head
            oComponents.Add(oCurve)
        Next
        ' The right side joins the end of the last head curve to the end of the rightmost sill
        ' curve (element 0 after reversal).
        oComponents.Add(New LineComponent(oCurveList(oCurveList.Length - 1).EndPoint, oCurveList2(0).EndPoint, ComponentLocations.RightSide, False))
        ' The Sill location is set on each curve before GenerateReverseLine is called. Only the
        ' reversed arc is added, so the sill runs right to left and closes the outline.
        For Each oCurve As RadiusComponent In oCurveList2
            oCurve.ComponentLocation = ComponentLocations.Sill
            oComponents.Add(oCurve.GenerateReverseLine())
        Next

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_FrenchOgeeOutRectIn() - One French Ogee & Rect "

    ''' <summary>
    ''' Draws a two-curve head at StartY+FaceDimension over a straight rectangular sill. The curves
    ''' are not shifted here, so the side lines end at the head chord height.
    ''' </summary>
    Private Function GC_FrenchOgeeOutRectIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False
        Dim bIsClockWise As Boolean = True
        Dim bHead As Boolean = True
        Dim iCurveElementCount As Integer = 2
        Dim oCurveList As RadiusComponent()

        Select Case Me.Facing
            Case WeltaRia.FacingTypes.Out
                bIsClockWise = False
            Case WeltaRia.FacingTypes.In
                bIsClockWise = True
        End Select

        ' The head is two uniform curves across the Width. Their direction comes from Facing as
        ' above.
        oCurveList = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(StartX, StartY + FaceDimension), New PointD(StartX + Width, StartY + FaceDimension), False), iCurveElementCount, 0, bIsClockWise)

        ' The outline order is: left side up, head curves left to right, right side down, then the
        ' sill back to the start corner.
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))
        For Each oCurve As RadiusComponent In oCurveList
            oCurve.ComponentLocation = ComponentLocations.Head
            oComponents.Add(oCurve)
        Next

        oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        Components.Add(New LineComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill, False))

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_RectOutFrenchOgeeIn() - One French Ogee & Rect "

    ''' <summary>
    ''' Draws a straight head over a sill made of two uniform curves. The sides and head are built
    ''' from the shifted curve endpoints, so they line up with the raised sill.
    ''' </summary>
    Private Function GC_RectOutFrenchOgeeIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False
        Dim bIsClockWise As Boolean = True
        Dim bHead As Boolean = True
        Dim iCurveElementCount As Integer = 2
        Dim oCurveList As RadiusComponent()

        Select Case Me.Facing
            Case WeltaRia.FacingTypes.Out
                bIsClockWise = False
            Case WeltaRia.FacingTypes.In
                bIsClockWise = True
        End Select

        ' The curves are generated on the StartY chord and then reversed, so element 0 is the
        ' rightmost and the last element is the leftmost. At least two elements are needed for the
        ' index 1 reads below.
        oCurveList = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Width, StartY), False), iCurveElementCount, 0, bIsClockWise)
        Array.Reverse(oCurveList)

        ' The whole sill is raised by the radius box height of element 1. This amount does not
        ' change as elements move, because translation keeps the box height.
        For Each oElement As IComponent In oCurveList
            'Vertical alignment!
            'So this should always right.
            oElement.Translate(oElement.StartPoint, New PointD(oElement.StartPoint.X, oElement.StartPoint.Y + (oCurveList(1).GetRadiusBox().Top - oCurveList(1).GetRadiusBox().Bottom)))
        Next

        ' The left side rises FaceDimension from the leftmost curve start, and the head spans
        ' across to the point FaceDimension above the rightmost curve end.
        oComponents.Add(New LineComponent(oCurveList(oCurveList.Length - 1).StartPoint, New PointD(oCurveList(oCurveList.Length - 1).StartPoint.X, oCurveList(oCurveList.Length - 1).StartPoint.Y + FaceDimension), ComponentLocations.LeftSide, False))
        Components.Add(New LineComponent(New PointD(oCurveList(oCurveList.Length - 1).StartPoint.X, oCurveList(oCurveList.Length - 1).StartPoint.Y + FaceDimension), New PointD(oCurveList(0).EndPoint.X, oCurveList(0).EndPoint.Y + FaceDimension), ComponentLocations.Head, False))
        oComponents.Add(New LineComponent(New PointD(oCurveList(0).EndPoint.X, oCurveList(0).EndPoint.Y + FaceDimension), oCurveList(0).EndPoint, ComponentLocations.RightSide, False))

        ' The reversed sill arcs run right to left, from the foot of the right side back to the
        ' foot of the left side.
        For Each oCurve As RadiusComponent In oCurveList
            oCurve.ComponentLocation = ComponentLocations.Sill
            oComponents.Add(oCurve.GenerateReverseLine())
        Next

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_BulletRail() "

    ''' <summary>
    ''' Draws a rail whose head and sill are arcs cut from one circle of Radius centred in the face.
    ''' Lines are added around the arcs to form the rest of the outline. It adds components only
    ''' when both the head and the sill lines cross that circle at least twice.
    ''' </summary>
    Private Function GC_BulletRail() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        ' A Radius of half the Width or more is set to 0, and then a default Radius is requested,
        ' before the circle is built.
        If Radius >= Width / 2 Then
            Radius = 0
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
        End If

        ' The circle is centred at (StartX + Width/2, StartY + FaceDimension/2) over a full turn.
        ' The head and sill lines lie FaceDimension/2 above and below its centre, at
        ' StartY+FaceDimension and StartY.
        Dim oRadMidCurve As New RadiusComponent(Radius, New PointD(StartX + (Width / 2), StartY + (FaceDimension / 2)), 0, (2 * Math.PI), ComponentLocations.NotSpecified)
        Dim olineMidUp As New LineComponent(New PointD(StartX, oRadMidCurve.CenterPoint.Y + (FaceDimension / 2)), New PointD(StartX + Width, oRadMidCurve.CenterPoint.Y + (FaceDimension / 2)), False)
        Dim olineMidDOwn As New LineComponent(New PointD(StartX, oRadMidCurve.CenterPoint.Y - (FaceDimension / 2)), New PointD(StartX + Width, oRadMidCurve.CenterPoint.Y - (FaceDimension / 2)), False)

        ' The lines meet the circle twice only when Radius exceeds FaceDimension/2. For example,
        ' with FaceDimension 4 and Radius 3, each crossing is sqrt(9 − 4) ≈ 2.236 either side of
        ' the centre X.
        Dim oHeadIntersectionPoints As PointD() = olineMidUp.GetIntersectionPoints(oRadMidCurve).ToArray()
        Dim oSillIntersectionPoints As PointD() = olineMidDOwn.GetIntersectionPoints(oRadMidCurve).ToArray()

        If oHeadIntersectionPoints.Length >= 2 And oSillIntersectionPoints.Length >= 2 Then
            oComponents.Add(New LineComponent(New PointD(StartX, oRadMidCurve.CenterPoint.Y - (FaceDimension / 2)), New PointD(StartX, oRadMidCurve.CenterPoint.Y + (FaceDimension / 2)), ComponentLocations.LeftSide, False))
            ' Each LineComponent built from the previous component continues the outline from that
            ' component. The code takes head crossing 1 as the end of the left head segment.
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), oHeadIntersectionPoints(1), ComponentLocations.LeftHead, False))

            Dim oRadHead As New RadiusComponent(ComponentLocations.Head)

            ' The head arc is calculated from crossing 0 to crossing 1 with Radius and then
            ' reversed. The right head segment chains from it to the top-right corner.
            oRadHead.CalculateFromStartPointEndPointRadius(oHeadIntersectionPoints(0), oHeadIntersectionPoints(1), Radius)
            oRadHead = oRadHead.GenerateReverseLine()
            oComponents.Add(oRadHead)

            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD((StartX + Width), oRadMidCurve.CenterPoint.Y + (FaceDimension / 2)), ComponentLocations.RightHead, False))
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD((StartX + Width), oRadMidCurve.CenterPoint.Y - (FaceDimension / 2)), ComponentLocations.RightSide, False))
            ' The right sill segment ends at sill crossing 0, and the sill arc then runs from
            ' crossing 1 to 0 before being reversed.
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), oSillIntersectionPoints(0), ComponentLocations.RightSill, False))

            Dim oRadSill As New RadiusComponent(ComponentLocations.Sill)

            oRadSill.CalculateFromStartPointEndPointRadius(oSillIntersectionPoints(1), oSillIntersectionPoints(0), Radius)
            oRadSill = oRadSill.GenerateReverseLine()
            oComponents.Add(oRadSill)
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, oRadMidCurve.CenterPoint.Y - (FaceDimension / 2)), ComponentLocations.LeftSill, False))

            'Stripping each point to 0 for X value and translating down to get around the null intersection point.
            For Each oElement As IComponent In Me.Components
                ' Every component in Components is shifted up by the absolute height of the sill
                ' arc's radius box. This is done after the outline is complete, so the shift uses
                ' the final sill arc.
                oElement.Translate(New PointD(0, StartY), New PointD(0, StartY + Math.Abs(oRadSill.GetRadiusBox().Height)))
            Next

            'Set boolean for successful GenerateComponents() exit.
            bIsSuccess = True

        End If

        Return bIsSuccess

    End Function

#End Region

#Region " GC_ArchDefRectOutArchDefRectIn() "

    ''' <summary>
    ''' Draws an outline with a straight flat of HorizontalDistance at each end of both the head and
    ''' the sill. Between the flats, the head and the sill each have an arc of Radius.
    ''' </summary>
    Private Function GC_ArchDefRectOutArchDefRectIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        ' A HorizontalDistance over half the Width is set to 0 before a default is requested. This
        ' keeps the two flats from overlapping.
        If HorizontalDistance > Width / 2 Then
            HorizontalDistance = 0
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.HorizontalDistance)
        End If

        ' The arc chord is Width − 2·HorizontalDistance. For example, Width 20 and
        ' HorizontalDistance 4 give a chord of 12, so any Radius under 6 triggers the request.
        ' Radius itself is not changed here.
        If Radius * 2 < Width - HorizontalDistance - HorizontalDistance Then
            'Radius is too small to span the arch opening.
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
        End If

        Me.Components.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))
        ' Each line after the first is chained from the last added component, so the order of
        ' these Add calls is the order of the outline.
        Me.Components.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + HorizontalDistance, StartY + FaceDimension), ComponentLocations.LeftHead, False))

        Dim oHead As New RadiusComponent(ComponentLocations.Head)

        ' The head arc is calculated from the right chord end to the left one and then reversed,
        ' so it runs left to right like the head segments around it.
        oHead.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width - HorizontalDistance, StartY + FaceDimension), New PointD(StartX + HorizontalDistance, StartY + FaceDimension), Radius)
        oHead = oHead.GenerateReverseLine()
        Me.Components.Add(oHead)

        Me.Components.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.RightHead, False))
        Me.Components.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        Me.Components.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width - HorizontalDistance, StartY), ComponentLocations.RightSill, False))

        Dim oSill As New RadiusComponent(ComponentLocations.Sill)

        ' The sill arc is not reversed. It already runs right to left, from the foot of the right
        ' sill segment toward the start corner.
        oSill.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width - HorizontalDistance, StartY), New PointD(StartX + HorizontalDistance, StartY), Radius)
        Me.Components.Add(oSill)
        Me.Components.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.LeftSill, False))

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_TrueCircleRail() - Displays the rail as a circle in drawing "

    ''' <summary>
    ''' The circle has radius Radius, its bottom at StartY, and is clipped by the sides at
    ''' StartX and StartX + Width. a = acos(Width / (2·Radius)) is the angle where a side meets
    ''' the circle. Example: Radius 5 and Width 8 give a ≈ 0.644; the sides meet the circle 3
    ''' above and 3 below the center, so each side is 6 long. Width must not exceed 2·Radius, or
    ''' Acos would return NaN; nothing is added then and False is returned.
    ''' </summary>
    Private Function GC_TrueCircleRail() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        ' A Radius of zero or less is rejected before it can be used as a divisor. When Width is
        ' exactly 2·Radius, the angle is 0 and both sides shrink to single points.
        If Radius <= 0 OrElse Radius < Width / 2 Then Return bIsSuccess

        ' The centre sits Radius above StartY in the middle of the Width, so the circle's lowest
        ' point is at StartY.
        Dim oPoint As New PointD(StartX + (Width / 2), StartY + Radius)
        Dim oHead As New RadiusComponent(ComponentLocations.Head)
        Dim oSill As New RadiusComponent(ComponentLocations.Sill)

        oHead.CenterPoint = oPoint
        oHead.Radius = Radius
        ' The head runs from the left crossing (π − a) across the top to the right crossing (a).
        oHead.StartAngle = Math.PI - Math.Acos((Width / 2) / Radius)
        oHead.EndAngle = Math.Acos((Width / 2) / Radius)

        oSill.CenterPoint = oPoint
        oSill.Radius = Radius
        oSill.StartAngle = (2 * Math.PI) - Math.Acos((Width / 2) / Radius)
        ' The sill runs from the lower-right crossing (2π − a) to the lower-left crossing (π + a).
        ' Its end therefore meets the start of the left side.
        oSill.EndAngle = Math.PI + Math.Acos((Width / 2) / Radius)

        ' The sides connect the arc endpoints, so the four pieces form a closed loop: left side,
        ' head, right side, sill.
        oComponents.Add(New LineComponent(oSill.EndPoint, oHead.StartPoint, ComponentLocations.LeftSide, False))
        oComponents.Add(oHead)
        oComponents.Add(New LineComponent(oHead.EndPoint, oSill.StartPoint, ComponentLocations.RightSide, False))

        Components.Add(oSill)

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_ScallopOutInvScallopIn() - Classic Rail "

    ''' <summary>
    ''' Draws a rail where two arcs of Radius bulge toward each other from the left and right sides.
    ''' The four pieces between their two crossing points become the head and sill arcs, and the two
    ''' straight sides of Height complete the outline.
    ''' </summary>
    Private Function GC_ScallopOutInvScallopIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        Dim oLineLeft As New LineComponent()
        Dim oLineRight As New LineComponent()

        Dim oLeftHeadRad As New RadiusComponent(ComponentLocations.LeftHead)
        Dim oRightHeadRad As New RadiusComponent(ComponentLocations.RightHead)
        Dim oLeftSillRad As New RadiusComponent(ComponentLocations.LeftSill)
        Dim oRightSillRad As New RadiusComponent(ComponentLocations.RightSill)

        Dim oMidHeadRad As New RadiusComponent()
        Dim oMidSillRad As New RadiusComponent()

        Dim oMidRadIntersectionPoints As New List(Of PointD)

        ' This side uses Height rather than FaceDimension, running from StartY up to StartY +
        ' Height. The right side runs the opposite way, top to bottom.
        oLineLeft.ComponentLocation = ComponentLocations.LeftSide
        oLineLeft.StartPoint = New PointD(StartX, StartY)
        oLineLeft.EndPoint = New PointD(StartX, StartY + Height)

        oLineRight.ComponentLocation = ComponentLocations.RightSide
        oLineRight.StartPoint = New PointD(StartX + Width, StartY + Height)
        oLineRight.EndPoint = New PointD(StartX + Width, StartY)

        oMidHeadRad.ComponentLocation = ComponentLocations.Head
        oMidSillRad.ComponentLocation = ComponentLocations.Head

        ' One arc spans the left side's endpoints and the other spans the right side's endpoints,
        ' both with Radius. Their crossings exist only when Radius covers half the Height and the
        ' arcs reach past each other across the Width.
        oMidHeadRad.CalculateFromStartPointEndPointRadius(oLineLeft.EndPoint, oLineLeft.StartPoint, Radius)
        oMidSillRad.CalculateFromStartPointEndPointRadius(oLineRight.StartPoint, oLineRight.EndPoint, Radius)

        ' The end angle of the left arc is shifted back by a full turn before the arcs are
        ' intersected.
        oMidHeadRad.EndAngle -= Math.PI * 2
        oMidRadIntersectionPoints = oMidHeadRad.GetIntersectionPoints(oMidSillRad)

        ' With any count other than two, nothing is added and the method returns False.
        If oMidRadIntersectionPoints.Count = 2 Then
            ' The crossing with the greater Y is stored in oIntersectBot and the other in
            ' oIntersectTop. The four arcs below each need a specific one of these points.
            Dim oIntersectBot As PointD
            Dim oIntersectTop As PointD
            'Deciding the Top and Bottom Point because they are critical to drawing.
            If oMidRadIntersectionPoints(0).Y > oMidRadIntersectionPoints(1).Y Then
                oIntersectBot = oMidRadIntersectionPoints(0)
                oIntersectTop = oMidRadIntersectionPoints(1)
            Else
                oIntersectBot = oMidRadIntersectionPoints(1)
                oIntersectTop = oMidRadIntersectionPoints(0)
            End If

            ' Each piece reuses the radius of the arc it belongs to and runs between one crossing
            ' and one end of that arc. Each piece is reversed before it is used.
            oLeftHeadRad.CalculateFromStartPointEndPointRadius(oIntersectBot, oMidHeadRad.StartPoint, oMidHeadRad.Radius)
            oLeftHeadRad = oLeftHeadRad.GenerateReverseLine()

            oRightHeadRad.CalculateFromStartPointEndPointRadius(oMidSillRad.StartPoint, oIntersectBot, oMidSillRad.Radius)
            oRightHeadRad = oRightHeadRad.GenerateReverseLine()

            oRightSillRad.CalculateFromStartPointEndPointRadius(oIntersectTop, oMidSillRad.EndPoint, oMidSillRad.Radius)
            oRightSillRad = oRightSillRad.GenerateReverseLine()

            oLeftSillRad.CalculateFromStartPointEndPointRadius(oMidHeadRad.EndPoint, oIntersectTop, oMidHeadRad.Radius)
            oLeftSillRad = oLeftSillRad.GenerateReverseLine()
        Else
            Return bIsSuccess
        End If

        ' The added order is left side, two head pieces, right side, two sill pieces. The lists
        ' are filled only after all four arcs have been built.
        oComponents.Add(oLineLeft)
        oComponents.Add(oLeftHeadRad)
        oComponents.Add(oRightHeadRad)
        oComponents.Add(oLineRight)
        oComponents.Add(oRightSillRad)
        oComponents.Add(oLeftSillRad)

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region

#Region " GC_RectOutDoubleArchIn() "

    ''' <summary>
    ''' Draws a rectangle with a straight head whose sill is two equal arcs. A straight segment of
    ''' HorizontalDistance lies between the arcs.
    ''' </summary>
    Private Function GC_RectOutDoubleArchIn() As Boolean

        'Initializing the return value.
        Dim bIsSuccess As Boolean = False

        ' A HorizontalDistance over half the Width is set to 0 before a default is requested.
        If HorizontalDistance > Width / 2 Then
            HorizontalDistance = 0
            Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.HorizontalDistance)
        End If

        Dim oRadiusLeftHead As New RadiusComponent()
        Dim oRadiusRightHead As New RadiusComponent()

        ' Each arc spans half of what the middle segment leaves. For example, Width 20 and
        ' HorizontalDistance 4 give 8, so the arcs cover X 0–8 and 12–20 from StartX, with a
        ' 4-wide straight sill between them.
        Dim dXChunkHead As Double = (Width - HorizontalDistance) / 2

        oRadiusLeftHead.ComponentLocation = ComponentLocations.Sill
        ' Both arcs run right to left, from the larger X to the smaller X. This direction lets the
        ' sill be traced from the right side back to the start corner without reversing them.
        oRadiusLeftHead.CalculateFromStartPointEndPointRadius(New PointD(StartX + dXChunkHead, StartY), New PointD(StartX, StartY), Radius)

        oRadiusRightHead.ComponentLocation = ComponentLocations.Sill
        oRadiusRightHead.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX + Width - dXChunkHead, StartY), Radius)

        ' The outline order is: left side up, straight head, right side down, right arc, the sill
        ' segment between the arcs, and the left arc ending at the start corner.
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.Head, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        oComponents.Add(oRadiusRightHead)
        oComponents.Add(New LineComponent(oRadiusRightHead.EndPoint, oRadiusLeftHead.StartPoint, ComponentLocations.Sill, False))
        oComponents.Add(oRadiusLeftHead)

        'Set boolean for successful GenerateComponents() exit.
        bIsSuccess = True

        Return bIsSuccess

    End Function

#End Region


#End Region

#End Region

End Class
