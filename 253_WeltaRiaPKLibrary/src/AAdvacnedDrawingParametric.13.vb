' Builds the outline of several extended window shapes as an ordered list of line and arc
' components, and checks that the dimensions a shape needs are set before it is recalculated. Each
' shape builder appends its pieces in the order left side, head, right side, sill. Each new line
' starts at the end of the piece added just before it, and the sill closes back to the first
' piece's start point. The elliptical builders take three arc pieces from
' GC_EllipseRadiusComponents, trim the angles of two of them and return False if the count is
' wrong or the facing is not Left or Right. HandleUnavailableDimensions gets the measurement list
' for a shape, removes the ones already set, raises a default-value request for the rest and then
' checks again.
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP


#Region "Member variables"
#End Region

#Region "Extended Interface"
    ''' <summary>
    ''' Each segment with a positive OSRadius becomes a RadiusComponent, and every other segment,
    ''' including a zero radius, becomes a LineComponent. An empty array yields a shape with no
    ''' components, which is still sorted and recalculated.
    ''' </summary>
    Public Shared Function GenerateFromSegmentList(ByVal SourceCompSegs() As CompSegment) As PKLibrary.GeneralShapeParametric
        Dim NewGA As New PKLibrary.GeneralShapeParametric
        For Each Seg As CompSegment In SourceCompSegs
            If Seg.OSRadius > 0 Then
                NewGA.Components.Add(New RadiusComponent(Seg))
            Else
                NewGA.Components.Add(New LineComponent(Seg))
            End If
        Next
        ' The sort runs before the recalculation, so the properties are worked out from the
        ' components in clockwise order rather than in input order.
        NewGA.SortComponentsClockwise()
        NewGA.RecalcuatePropertiesFromComponents()
        Return NewGA
    End Function
    ''' <summary>
    ''' Shadows hides any inherited member of this name; the conversion itself is done by
    ''' SharedLibrary.GenerateADPFromGlass.
    ''' </summary>
    Public Shared Shadows Function GenerateFromGlass(ByVal source As Glass) As AAdvacnedDrawingParametric
        Return SharedLibrary.GenerateADPFromGlass(source)
    End Function
#End Region

#Region "Generate Components"
    ''' <summary>
    ''' The elliptical part spans the full Width and rises Height minus ShortSide above the straight
    ''' sides. Only two of the three returned arc pieces are used, chosen by Facing. The method
    ''' returns False without adding anything if the helper does not return exactly three pieces or
    ''' Facing is neither Left nor Right. The closing sill reads Components(0), so the component
    ''' list has to be empty when this runs.
    ''' </summary>
    Private Function GC_ExtendedQuarterEllipse() As Boolean
        Dim EllipseComponents As IList(Of RadiusComponent)
        Dim Success As Boolean = True
        Dim newHeight As Double = Me.Height
        Dim newWidth As Double = Me.Width
        Dim newStartX As Double = Me.StartX
        Dim newRadius As Double = Me.MinorRadius

        ' For example, Height 40 and ShortSide 10 give a 30 high elliptical rise, anchored at EndY
        ' minus 30.
        Dim newShortSide As Double = newHeight - Me.ShortSide
        Dim EllipseCalc As SharedLibrary.MathHelpers.EllipseCalculator = Nothing

        ' For a left-facing shape the ellipse is anchored from EndX instead of StartX, which
        ' mirrors the curve.
        If Me.Facing = FacingTypes.Left Then
            newStartX = Me.EndX
        End If
        EllipseComponents = GC_EllipseRadiusComponents(newWidth, newShortSide, newRadius, New PointD(newStartX, Me.EndY - newShortSide), ComponentLocations.RightSide, EllipseCalc)
        If EllipseComponents.Count = 3 Then
            Select Case Me.Facing
                Case FacingTypes.Right
                    ' A copy of the middle arc is given StartAngle π/2, which clips the arc at
                    ' that angle. Its StartPoint is read below after this change, so the left side
                    ' meets the clipped arc.
                    Dim Radius1 As New RadiusComponent(EllipseComponents(1))
                    Radius1.StartAngle = System.Math.PI / 2
                    Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Radius1.StartPoint.Y), ComponentLocations.LeftSide, False))
                    Components.Add(Radius1)
                    Components.Add(EllipseComponents(2))
                    ' The right side drops straight down from the end of the last arc to StartY,
                    ' and the sill then returns to the start point of the first component to close
                    ' the outline.
                    Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(Components(Components.Count - 1).EndPoint.X, Me.StartY), ComponentLocations.RightSide, False))
                    Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.Sill, False))
                Case FacingTypes.Left
                    ' This mirrors the right-facing case: the first piece is followed by the
                    ' middle arc cut off at EndAngle π/2, and the straight sides come after the
                    ' curve.
                    Dim Radius2 As New RadiusComponent(EllipseComponents(1))
                    Radius2.EndAngle = System.Math.PI / 2
                    Components.Add(EllipseComponents(0))
                    Components.Add(Radius2)
                    Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide, False))
                    Components.Add(New LineComponent(Components(Components.Count - 1), New PointD(Components(0).StartPoint.X, Me.StartY), ComponentLocations.Sill, False))
                    Components.Add(New LineComponent(Components(Components.Count - 1), Components(0).StartPoint, ComponentLocations.LeftSide, False))
                ' Bay and any other facing cannot be drawn by this shape, so the method reports
                ' failure.
                Case Else
                    Success = False
            End Select
        Else
            Success = False
        End If
        Return Success
    End Function
    Private Function GC_ExtendedQuarterEllipticalMajorEyebrow() As Boolean
        ' The horizontal reach of the sub-ellipse is derived from SubMajorAxis, and its vertical
        ' reach from the shape alone.
        Dim HyoOffset As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, Me.SubMajorAxis)
        Dim VertOffset As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        ' X starts as Double.Epsilon and is set only for Left or Right. Any other facing leaves it
        ' unset, but the Select below then returns False anyway.
        Dim TanStartPoint As New PointD(Double.Epsilon, Me.StartY + Me.ShortSide)
        Select Case Me.Facing
            Case FacingTypes.Left
                TanStartPoint.X = Me.StartX + HyoOffset
            Case FacingTypes.Right
                TanStartPoint.X = Me.StartX + Me.Width - HyoOffset
        End Select
        Dim EllipseCalc As SharedLibrary.MathHelpers.EllipseCalculator = Nothing
        Dim TempComps As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(HyoOffset, VertOffset, Me.MinorRadius, _
                                                                                TanStartPoint, ComponentLocations.RightSide, EllipseCalc)
        ' A wrong piece count fails before anything is added, so the component list is left
        ' unchanged.
        If TempComps.Count <> 3 Then Return False

        ' This is the angle where the major arc meets the far side. For example, HyoOffset 30,
        ' Width 20 and MajorRadius 20 give Acos(0.5) = π/3. An argument outside −1 to 1 makes Acos
        ' return NaN.
        Dim newAngle As Double = System.Math.Acos((HyoOffset - Me.Width) / Me.MajorRadius)
        Select Case Me.Facing
            Case FacingTypes.Left
                ' For Left the middle arc is trimmed at the mirrored angle π − newAngle and used
                ' with the first piece. For Right, further down, the start angle is trimmed and
                ' pieces 1 and 2 are used.
                TempComps(1).EndAngle = System.Math.PI - newAngle
                Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                 New PointD(Me.StartX, TempComps(0).StartPoint.Y), _
                                                 ComponentLocations.LeftSide, False))
                Components.AddRange(New IComponent() {TempComps(0), TempComps(1)})
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                                                 New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                 ComponentLocations.RightSide, False))
                ' The sill runs from the end of the right side back to the X of the first
                ' component at StartY, which is also where that first line begins.
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                             New PointD(Components(0).StartPoint.X, StartY), _
                             ComponentLocations.Sill, False))
                Return True

            Case FacingTypes.Right
                ' Trimming StartAngle moves TempComps(1).StartPoint, and the left side line that
                ' follows reads that point, so this assignment has to come first.
                TempComps(1).StartAngle = newAngle
                Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                 New PointD(Me.StartX, TempComps(1).StartPoint.Y), _
                                                 ComponentLocations.LeftSide, False))
                Components.AddRange(New IComponent() {TempComps(1), TempComps(2)})
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                    New PointD(Me.StartX + Me.Width, Me.StartY), _
                    ComponentLocations.RightSide, False))
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                             New PointD(Components(0).StartPoint.X, StartY), _
                             ComponentLocations.Sill, False))
                Return True

            Case Else
                Return False
        End Select
    End Function
    Private Function GC_ExtendedQuarterEllipticalMinorEyebrow() As Boolean
        ' Here the vertical reach comes first, and the horizontal reach is derived from it, the
        ' reverse of the major eyebrow.
        Dim VertOffset As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(Me)
        Dim HorzOffset As Double = SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(Me, VertOffset)
        ' The tangent point sits VertOffset below the top. It is placed on the right edge for Left
        ' and on the left edge for Right.
        Dim TanStartPoint As New PointD(Double.Epsilon, Me.StartY + Me.Height - VertOffset)
        Select Case Me.Facing
            Case FacingTypes.Left
                TanStartPoint.X = Me.StartX + Me.Width
            Case FacingTypes.Right
                TanStartPoint.X = Me.StartX
        End Select
        Dim EllipseCalc As SharedLibrary.MathHelpers.EllipseCalculator = Nothing
        Dim TempComps As IList(Of RadiusComponent) = GC_EllipseRadiusComponents(HorzOffset, VertOffset, Me.MinorRadius, _
                                                                                TanStartPoint, ComponentLocations.RightSide, EllipseCalc)
        If TempComps.Count <> 3 Then Return False

        ' This is the angle on the minor arc where the overrun HorzOffset − Width is cut off. For
        ' example, MinorRadius 10, HorzOffset 25 and Width 20 give Acos((10 − 5)/10) = Acos(0.5) =
        ' π/3.
        Dim NewAngle As Double = System.Math.Acos((Me.MinorRadius - (HorzOffset - Me.Width)) / Me.MinorRadius)
        Select Case Me.Facing
            Case FacingTypes.Left
                ' For Left the first piece starts at π − NewAngle and the middle piece is cut at
                ' π/2, so the two trimmed arcs form the head.
                TempComps(0).StartAngle = System.Math.PI - NewAngle
                TempComps(1).EndAngle = System.Math.PI / 2
                Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                 New PointD(Me.StartX, TempComps(0).StartPoint.Y), _
                                                 ComponentLocations.LeftSide, False))
                Components.AddRange(New IComponent() {TempComps(0), TempComps(1)})
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                                                 New PointD(Me.StartX + Me.Width, Me.StartY), _
                                                 ComponentLocations.RightSide, False))
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                             New PointD(Components(0).StartPoint.X, StartY), _
                             ComponentLocations.Sill, False))
                Return True

            Case FacingTypes.Right
                ' For Right the trimming mirrors the Left case: the last piece ends at NewAngle
                ' and the middle piece starts at π/2.
                TempComps(2).EndAngle = NewAngle
                TempComps(1).StartAngle = System.Math.PI / 2
                Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                                 New PointD(Me.StartX, TempComps(1).StartPoint.Y), _
                                                 ComponentLocations.LeftSide, False))
                Components.AddRange(New IComponent() {TempComps(1), TempComps(2)})
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                             New PointD(Me.StartX + Me.Width, Me.StartY), _
                             ComponentLocations.RightSide, False))
                Components.Add(New LineComponent(Components(Components.Count - 1), _
                             New PointD(Components(0).StartPoint.X, StartY), _
                             ComponentLocations.Sill, False))
                Return True

            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Draws the head as an arc of Radius through the two top corners, with full-height straight
    ''' sides. No input is checked, so this builder reports no failure.
    ''' </summary>
    Private Sub GC_ExtendedInverseEyebrow()
        'Left side of the window
        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.Height), ComponentLocations.LeftSide, False))

        'Head of the window
        Dim HeadComp As RadiusComponent = New RadiusComponent(ComponentLocations.Head)
        ' The arc's chord is the full Width at the top edge, StartY + Height.
        HeadComp.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY + Me.Height), _
                                                             New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height), _
                                                             Me.Radius)
        oComponents.Add(HeadComp)


        'Right side of the window
        oComponents.Add(New LineComponent( _
            oComponents(oComponents.Count - 1), _
            New PointD(Me.StartX + Me.Width, Me.StartY), _
            ComponentLocations.RightSide, False))

        'Sill
        oComponents.Add(New LineComponent( _
            oComponents(oComponents.Count - 1), _
            New PointD(Me.StartX, Me.StartY), _
            ComponentLocations.Sill, False))
    End Sub
    Private Sub GC_ExtendedOgeeEyebrow()
        'Calculate the Extended Ogee
        Dim newYTan As Double = System.Math.Cos(System.Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        Dim newYCircle As Double = System.Math.Cos(System.Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        ' The outer arcs are centred R above the tops of the side lines. The middle circle's
        ' centre lies halfway across and newYTan below them, which is 10 from each outer centre in
        ' the example above.
        Dim newP1 As New PointD(Me.StartX, Me.StartY + Me.ShortSide + Me.Radius)
        Dim newP2 As New PointD(Me.StartX + Me.Width / 2, newP1.Y - newYTan)
        Dim newP3 As New PointD(Me.StartX + Me.Width, Me.StartY + Me.ShortSide + Me.Radius)

        'Figure out the directions
        Dim newDirection As Double
        Dim newInvDirection As Double
        Dim newSillDirection As Double
        Dim newSillInvDirection As Double

        ' The direction from P1 to P2 ends the first arc where it touches the middle circle.
        ' Adding π gives the opposite direction, from P2 back toward P1, where the middle arc
        ' begins.
        Dim newVector As New VectorComponent()
        newVector.GenerateFromStartPointEndPoint(newP1, newP2)
        newDirection = newVector.AbsoluteDirection
        newVector.Direction += System.Math.PI
        newInvDirection = newVector.AbsoluteDirection

        newVector = New VectorComponent()
        newVector.GenerateFromStartPointEndPoint(newP3, newP2)
        newSillDirection = newVector.AbsoluteDirection
        newVector.Direction += System.Math.PI
        newSillInvDirection = newVector.AbsoluteDirection

        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.ShortSide), _
                                          ComponentLocations.LeftSide, False))
        ' The angle 3π/2 around P1 falls at (StartX, StartY + ShortSide), which is exactly where
        ' the left side line ends.
        oComponents.Add(New RadiusComponent(Me.Radius, newP1, 3 * System.Math.PI / 2, newDirection, ComponentLocations.Head))
        ' The middle arc runs between the two reversed directions, so it starts where the first
        ' arc ends and stops where the third begins.
        oComponents.Add(New RadiusComponent(Me.Radius, newP2, newInvDirection, newSillInvDirection, ComponentLocations.Head))
        ' Ending at 3π/2 around P3 lands on (StartX + Width, StartY + ShortSide), where the right
        ' side line starts.
        oComponents.Add(New RadiusComponent(Me.Radius, newP3, _
                                            newSillDirection, 3 * System.Math.PI / 2, ComponentLocations.Head))
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.ShortSide), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                          ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY), _
                                          ComponentLocations.Sill, False))
    End Sub
    Private Function GC_ExtendedAsymmetricalEyebrow() As Boolean
        Dim Success As Boolean = False
        ' The circle is centred at (XAxis, YAxis). The head's Y values are read off it at the
        ' right edge for TopY and at the left edge for BottomY.
        Dim TopY As Double = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.StartX + Me.Width, New PointD(Me.XAxis, Me.YAxis), Me.Radius)
        Dim BottomY As Double = SharedLibrary.DrawingHelpers.GetYValueFromCircle(Me.StartX, New PointD(Me.XAxis, Me.YAxis), Me.Radius)
        ' The arc is built from right to left, and its centre is then forced to the given axis
        ' point rather than left as the constructor computed it.
        Dim newRadComp As New RadiusComponent(New PointD(Me.StartX + Me.Width, TopY), New PointD(Me.StartX, BottomY), Me.Radius, False)
        newRadComp.ComponentLocation = ComponentLocations.Head
        newRadComp.CenterPoint = New PointD(Me.XAxis, Me.YAxis)
        ' The left side rises to the arc's EndPoint, which is the left-edge end of the
        ' right-to-left arc.
        Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, newRadComp.EndPoint.Y), _
                                         ComponentLocations.LeftSide, False))
        ' The component returned by GenerateReverseLine is what is added, not newRadComp, so the
        ' head continues from the top of the left side.
        Components.Add(newRadComp.GenerateReverseLine())
        ' The right side and sill chain from the last added component as in the other builders.
        ' Success is set to True unconditionally.
        oComponents.Add(New LineComponent( _
                                          oComponents(oComponents.Count - 1), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                          ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent( _
                                          oComponents(oComponents.Count - 1), _
                                          New PointD(Me.StartX, Me.StartY), _
                                          ComponentLocations.Sill, False))
        Success = True
        Return Success
    End Function

#End Region

#Region "Recalculate New Code 52"
    ''' <summary>
    ''' Returns True when every dimension the shape needs is set, either already or after listeners
    ''' of the default-value request have supplied it. It returns False if any are still missing
    ''' after that single request.
    ''' </summary>
    Protected Function HandleUnavailableDimensions(ByVal targetShape As ExtendedShapes) As Boolean
        Dim newList As List(Of ExtendedMeasurementTypes) = GetMeasurementTypesForShape(targetShape)
        Dim MissingList As List(Of ExtendedMeasurementTypes) = GetUnavailableDimensionsList(newList)
        If MissingList.Count > 0 Then
            ' Listeners may set properties in response, so the list is rebuilt from the current
            ' values instead of reusing MissingList.
            OnDefaultPropertyRequested(MissingList.ToArray())
            MissingList = GetUnavailableDimensionsList(newList)
            If MissingList.Count > 0 Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Works on a copy, so the caller's list is not changed. StartX, StartY and PitchOffset always
    ''' count as available. Most measurements count only when their value is above zero,
    ''' FacingDirection counts unless Facing is Bay, and XAxis and YAxis count unless they equal
    ''' Double.MinValue. IndexOf/RemoveAt removes only the first occurrence, so a duplicated entry
    ''' stays in the result. For example, Width 0 leaves Width listed as missing.
    ''' </summary>
    Private Function GetUnavailableDimensionsList(ByVal TargetDimensions As List(Of ExtendedMeasurementTypes)) As List(Of ExtendedMeasurementTypes)
        Dim newList As New List(Of ExtendedMeasurementTypes)(TargetDimensions)
        Dim Index As Integer = newList.IndexOf(ExtendedMeasurementTypes.StartX)
        If Index >= 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.StartY)
        If Index >= 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.Width)
        If Index >= 0 AndAlso Me.Width > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.Height)
        If Index >= 0 AndAlso Me.Height > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.ShortSide)
        If Index >= 0 AndAlso Me.ShortSide > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.TallSide)
        If Index >= 0 AndAlso Me.TallSide > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.HeadLength)
        If Index >= 0 AndAlso Me.HeadLength > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.Radius)
        If Index >= 0 AndAlso Me.Radius > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.MinorRadius)
        If Index >= 0 AndAlso Me.MinorRadius > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.MajorRadius)
        If Index >= 0 AndAlso Me.MajorRadius > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.Face)
        If Index >= 0 AndAlso Me.FaceDimension > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.FacingDirection)
        If Index >= 0 AndAlso Me.Facing <> FacingTypes.Bay Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.HorizontalDistance)
        If Index >= 0 AndAlso Me.HorizontalDistance > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.XAxis)
        If Index >= 0 AndAlso Me.XAxis > Double.MinValue Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.YAxis)
        If Index >= 0 AndAlso Me.YAxis > Double.MinValue Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.PitchOffset)
        If Index >= 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.PitchAngle)
        If Index >= 0 AndAlso Me.PitchAngle > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.SubMajorAxis)
        If Index >= 0 AndAlso Me.SubMajorAxis > 0 Then newList.RemoveAt(Index)
        Index = newList.IndexOf(ExtendedMeasurementTypes.SubMinorAxis)
        If Index >= 0 AndAlso Me.SubMinorAxis > 0 Then newList.RemoveAt(Index)
        Return newList
    End Function

    ''' <summary>
    ''' Uses the instance's current Shape, so the result changes whenever Shape changes.
    ''' </summary>
    Public Overloads Function GetMeasurementTypesForShape() As System.Collections.Generic.List(Of ExtendedMeasurementTypes)
        Return GetMeasurementTypesForShape(Me.Shape)
    End Function
    ''' <summary>
    ''' Forwards to the two-argument overload with True as the second argument.
    ''' </summary>
    Public Shared Overloads Function GetMeasurementTypesForShape(ByVal SourceShape As ExtendedShapes) As System.Collections.Generic.List(Of ExtendedMeasurementTypes)
        Return GetMeasurementTypesForShape(SourceShape, True)
    End Function
#End Region

End Class
