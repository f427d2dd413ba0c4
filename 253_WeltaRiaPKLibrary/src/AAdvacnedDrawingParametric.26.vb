Imports System.Drawing
Imports ZALDETIA.DataServices.Data
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.SharedLibrary
Imports System.Drawing.Drawing2D
Imports WeltaRia.FENMEROTracing
Imports ZALDETIA.ClassLibrary.Trace.Log
Imports ZALDETIA.ClassLibrary.Trace.Tracing.PK
Imports System.Xml.Serialization
Imports System.ComponentModel

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Components "

    ''' <summary>
    ''' Returns the component that continues from SourceComponent's end point, matching within 0.002
    ''' on each axis. A component whose start matches is preferred. Failing that, one whose end
    ''' matches is reversed and written back into Components at its index, so this call changes the
    ''' list. Returns Nothing when no component touches the end point.
    ''' </summary>
    Private Function GetPairedComponent(ByVal SourceComponent As IComponent) As IComponent
        Dim oAComponent As IComponent = Nothing

        'Find Component where SourceComponent.EndPoint = Component.StartPoint
        If IsNothing(oAComponent) Then
            For Each oComponent As IComponent In Components
                If oComponent IsNot SourceComponent Then
                    If Math.Abs(oComponent.StartPoint.X - SourceComponent.EndPoint.X) < 0.002 _
                    And Math.Abs(oComponent.StartPoint.Y - SourceComponent.EndPoint.Y) < 0.002 Then
                        oAComponent = oComponent
                        Exit For
                    End If
                End If
            Next
        End If

        'Find Component where SourceComponent.EndPoint = Component.EndPoint (this one has to be reversed)
        If IsNothing(oAComponent) Then
            Dim ComponentIndex As Integer = -1

            For Each oComponent As IComponent In Components
                If oComponent IsNot SourceComponent Then
                    If Math.Abs(oComponent.EndPoint.X - SourceComponent.EndPoint.X) < 0.002 _
                    And Math.Abs(oComponent.EndPoint.Y - SourceComponent.EndPoint.Y) < 0.002 Then
                        ' Only lines and arcs are reversed. A component of another type is
                        ' returned as found, and the list is left unchanged.
                        Select Case oComponent.ComponentType
                            Case ComponentTypes.Line
                                ComponentIndex = Components.IndexOf(oComponent)
                                oComponent = DirectCast(oComponent, LineComponent).GenerateReverseLine
                            Case ComponentTypes.Radius
                                ComponentIndex = Components.IndexOf(oComponent)
                                oComponent = DirectCast(oComponent, RadiusComponent).GenerateReverseLine
                        End Select
                        oAComponent = oComponent
                        Exit For
                    End If
                End If
            Next

            'If we found a paired component then replace it with the reversed version
            If ComponentIndex >= 0 Then
                Components(ComponentIndex) = oAComponent
            End If
        End If

        Return oAComponent
    End Function

    ''' <summary>
    ''' Treats the components as a loop, with the last paired with the first. An arc's end angle is
    ''' snapped onto the next arc's start angle when they differ by less than 0.0001. Lines and
    ''' arc-to-line joints are not touched. A single arc is compared with its own start angle.
    ''' </summary>
    Public Sub CloseGapErrors()
        If Components.Count > 0 Then
            For intComponent As Integer = 0 To Components.Count - 1

                Dim oPaired As IComponent = Nothing

                If intComponent = Components.Count - 1 Then        'We are checking the last component
                    oPaired = Components.Item(0)
                Else                                                'We are checking all other components
                    oPaired = Components.Item(intComponent + 1)
                End If

                Select Case Components.Item(intComponent).ComponentType
                    Case ComponentTypes.Line
                        'DO NOTHING - AT LEAST NOT CURRENTLY
                    Case ComponentTypes.Radius
                        If oPaired.ComponentType = ComponentTypes.Radius Then
                            If Math.Abs(CType(Components.Item(intComponent), RadiusComponent).EndAngle - CType(oPaired, RadiusComponent).StartAngle) < 0.0001 Then
                                CType(Components.Item(intComponent), RadiusComponent).EndAngle = CType(oPaired, RadiusComponent).StartAngle
                            End If
                        End If
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' A component is removed when its start, end and midpoint all lie on another component. A
    ''' component already marked is not used to mark others, so of two identical components the
    ''' first one found stays.
    ''' </summary>
    Public Sub RemoveOverlappingComponents()
        Dim oOverlappingComponentsList As New List(Of IComponent)

        For Each oComponent As IComponent In Components
            If Not oOverlappingComponentsList.Contains(oComponent) Then
                For Each oCheckComponent As IComponent In Components
                    If oCheckComponent IsNot oComponent Then        'Must skip identical objects
                        'Add to the remove list if both endpoints are on the line.
                        If oComponent.IsPointOnLine(oCheckComponent.StartPoint) AndAlso oComponent.IsPointOnLine(oCheckComponent.EndPoint) AndAlso oComponent.IsPointOnLine(oCheckComponent.MidPoint) Then
                            oOverlappingComponentsList.Add(oCheckComponent)
                        End If
                    End If
                Next
            End If
        Next

        'Now remove the components
        For Each oComponent As IComponent In oOverlappingComponentsList
            ' Removal is deferred so Components is not changed while it is being enumerated.
            Components.Remove(oComponent)
        Next

    End Sub

    ''' <summary>
    ''' This method will attempt to simplify components by combining components where possible
    ''' </summary>
    ''' <remarks>This code assumes that each line has the start and end points inline with each other.  No attempt to correct that is done in this method</remarks>
    Public Sub SimplifyComponents()

        Dim oRemoveList As New List(Of IComponent)


        ' With fewer than two components there is nothing to combine.
        If Components.Count > 1 Then
            ' Each surviving component is extended over its consecutive followers while they can
            ' be merged, stopping at the first that can't. UpdateEndPoint moves the end before the
            ' next comparison, so the chain keeps matching: lines (0,0)-(1,0), (1,0)-(2,0),
            ' (2,0)-(3,0) end as one line (0,0)-(3,0).
            For ComponentIndex1 As Integer = 0 To Components.Count - 1

                'Need to determine if the ComponentIndex1 has been removed as part of the previous component option.
                If Not (oRemoveList.Contains(Components.Item(ComponentIndex1))) Then
                    For ComponentIndex2 As Integer = ComponentIndex1 + 1 To Components.Count - 1
                        If CanComponentsBeSimplified(Components.Item(ComponentIndex1), Components.Item(ComponentIndex2)) Then
                            Components.Item(ComponentIndex1).UpdateEndPoint(Components.Item(ComponentIndex2).EndPoint)
                            oRemoveList.Add(CType(Components.Item(ComponentIndex2), IComponent))
                        Else
                            Exit For
                        End If
                    Next
                End If

            Next

            'Now remove the components
            For Each Component As IComponent In oRemoveList
                ' Removal waits until the scan is done so the indices used above stay valid.
                Components.Remove(Component)
            Next

            'Now check the first component against the previous component and see if they can be combined
            If (Components.Count > 1) Then
                ' The list is treated as a closed loop. If the last component runs straight into
                ' the first, the first takes the last one's start point and the last is dropped. A
                ' rectangle whose list starts halfway along the bottom edge gets that edge back as
                ' one line.
                If CanComponentsBeSimplified(Components.Item(Components.Count - 1), Components.Item(0)) Then
                    Components.Item(0).UpdateStartPoint(Components.Item(Components.Count - 1).StartPoint)
                    Components.RemoveAt(Components.Count - 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts only the strict end-to-start joint; the three-argument form can also accept any
    ''' intersection.
    ''' </summary>
    Public Shared Function CanComponentsBeSimplified(ByVal PrimaryComponent As IComponent, ByVal SecondaryComponent As IComponent) As Boolean
        Dim bReturn As Boolean = False

        bReturn = CanComponentsBeSimplified(PrimaryComponent, SecondaryComponent, False)

        Return bReturn
    End Function

    Public Shared Function CanComponentsBeSimplified(ByVal PrimaryComponent As IComponent, ByVal SecondaryComponent As IComponent, ByVal CheckAllIntersections As Boolean) As Boolean

        Dim bReturn As Boolean = False

        ' Only a line with a line or an arc with an arc can merge. The primary's end must meet the
        ' secondary's start, unless CheckAllIntersections accepts any crossing between them.
        If PrimaryComponent.ComponentType = SecondaryComponent.ComponentType Then
            If SharedLibrary.MathHelpers.PointsAreEqual(PrimaryComponent.EndPoint, SecondaryComponent.StartPoint) OrElse _
            (CheckAllIntersections AndAlso GetComponentIntersections(PrimaryComponent, SecondaryComponent).Count > 0) Then
                Select Case PrimaryComponent.ComponentType
                    Case ComponentTypes.Line
                        Dim vec1 As VectorComponent = DirectCast(PrimaryComponent, LineComponent).GetVector
                        Dim vec2 As VectorComponent = DirectCast(SecondaryComponent, LineComponent).GetVector

                        ' A direction within 0.0001 of 2π is folded to 0, so a line at 2π and a
                        ' line at 0 compare as parallel.
                        If Math.Abs(vec1.Direction - 2 * Math.PI) < 0.0001 Then
                            vec1.Direction = 0
                        End If

                        If Math.Abs(vec2.Direction - 2 * Math.PI) < 0.0001 Then
                            vec2.Direction = 0
                        End If

                        ' Lines merge when their directions agree within 0.0001. With
                        ' CheckAllIntersections, opposite lines also merge, but only when the
                        ' primary's direction exceeds the secondary's by π: π against 0 merges, 0
                        ' against π does not.
                        If (Math.Abs(vec1.Direction - vec2.Direction) < 0.0001) OrElse _
                            (CheckAllIntersections AndAlso Math.Abs(vec1.Direction - vec2.Direction - Math.PI) < 0.0001) Then
                            bReturn = True
                        End If

                    Case ComponentTypes.Radius
                        ' Arcs merge only with the same centre, radii within 0.001, and sweeps
                        ' turning the same way (both positive or both not).
                        If SharedLibrary.MathHelpers.PointsAreEqual(DirectCast(PrimaryComponent, RadiusComponent).CenterPoint, DirectCast(SecondaryComponent, RadiusComponent).CenterPoint) Then
                            If Math.Abs(DirectCast(PrimaryComponent, RadiusComponent).Radius - DirectCast(SecondaryComponent, RadiusComponent).Radius) < 0.001 Then
                                If ((DirectCast(PrimaryComponent, RadiusComponent).SweepAngle > 0) = (DirectCast(SecondaryComponent, RadiusComponent).SweepAngle > 0)) Then
                                    bReturn = True
                                End If
                            End If
                        End If
                End Select
            End If
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Moves every component by the offset from ReferencePoint to DestinationPoint, then re-derives
    ''' the shape's properties from the moved components. Equal points return early without
    ''' recalculating.
    ''' </summary>
    Public Overridable Sub Translate(ReferencePoint As PointD, DestinationPoint As PointD) Implements IAdvancedDrawingParametric.Translate
        If SharedLibrary.MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then Exit Sub

        For Each oComponent As IComponent In Components
            oComponent.Translate(ReferencePoint, DestinationPoint)
        Next

        RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Returns a new set of components based on the current ADP members, sized by the provided widthscalefactor and heigthscalefactor
    ''' </summary>
    ''' <remarks>This method does not scale attached ADP's
    ''' This method returns a set of inactive components (suitable for layers or other non-ADP use)</remarks>
    Public Overridable Function GetScaledComponents(WidthScaleFactor As Double, HeightScaleFactor As Double) As IComponent() Implements IAdvancedDrawingParametric.GetScaledComponents
        ' Scaling is about the origin (0,0), not the shape's start: a shape at StartX 10 scaled by
        ' 2 in width moves to 20. Matrix takes Single values, so the factors are narrowed to
        ' Single. Components other than lines and arcs are left out of the result.
        Dim oComponents As New List(Of IComponent)
        Dim oMatrix As New System.Drawing.Drawing2D.Matrix

        'Setup the matrix object
        oMatrix.Scale(WidthScaleFactor, HeightScaleFactor)

        For Each oComponent As IComponent In Components
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    oComponents.Add(oComponent.GetTransformedComponent(oMatrix))
                Case ComponentTypes.Radius
                    oComponents.Add(CType(oComponent, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oMatrix))
            End Select
        Next

        oMatrix.Dispose()
        Return oComponents.ToArray
    End Function

    Public Overridable Function GetTranslatedComponents(XOffset As Double, YOffset As Double) As IComponent() Implements IAdvancedDrawingParametric.GetTranslatedComponents
        ' Offsets are narrowed to Single for Matrix. Components itself is not moved, and
        ' components other than lines and arcs are left out.
        Dim oComponents As New List(Of IComponent)
        Dim oMatrix As New System.Drawing.Drawing2D.Matrix

        'Setup the matrix object
        oMatrix.Translate(XOffset, YOffset)

        For Each oComponent As IComponent In Components
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    oComponents.Add(oComponent.GetTransformedComponent(oMatrix))
                Case ComponentTypes.Radius
                    oComponents.Add(CType(oComponent, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oMatrix))
            End Select
        Next

        oMatrix.Dispose()
        Return oComponents.ToArray
    End Function

    ''' <summary>
    ''' Returns a new set of components that start and end at the opposite points (effectively reversed)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetReversedComponents() As IComponent() Implements IAdvancedDrawingParametric.GetReversedComponents
        Dim oComponents As New List(Of IComponent)

        ' Walks backwards and reverses each piece, so a chain A→B→C comes back as C'→B'→A', each
        ' ending where the next starts. Components itself is unchanged, and only lines and arcs
        ' are included.
        For i As Integer = Components.Count - 1 To 0 Step -1
            Select Case Components(i).ComponentType
                Case ComponentTypes.Line
                    oComponents.Add(DirectCast(Components(i), LineComponent).GenerateReverseLine)
                Case ComponentTypes.Radius
                    oComponents.Add(DirectCast(Components(i), RadiusComponent).GenerateReverseLine)
            End Select
        Next

        Return oComponents.ToArray
    End Function

    Public Overridable Function IsPointInside(SourcePoint As PointD) As Boolean Implements IAdvancedDrawingParametric.IsPointInside
        'How the algorithm works.....
        '1. In order to use this method correctly to find out if the centerpoint of a door is within an ADP you
        '   will need to reverse the Y axis of the door relative to the ADP.
        '2. Add the x-offset to the centerpoint and pass the updated point to this method
        '3. This method will use a ray casting algorithm to determine if the point is inside the shape or not
        '4. The method will cast out a ray 5000 inches to the right to determine the point that is being evaluated
        '5. The method will then check how many line intersections there are with already existing components
        '6. If there is an even number then the point is OUTSIDE the shape
        '   If there is an odd number then we need to check again starting from point cp vertically
        '   If there is an even number then the point is OUTSIDE the shape
        '   If there is an odd number then the point is INSIDE the shape

        Dim cp As PointD = SourcePoint
        Dim cpEnd As New PointD(SourcePoint.X + 5000, SourcePoint.Y)
        Dim l As New LineComponent(cp, cpEnd, False)
        ' Casts a horizontal ray 5000 units to the right of the point. Parts of the outline
        ' farther right than that are never crossed, so the test assumes the shape fits within
        ' that reach.
        Dim ipts As List(Of PointD) = l.GetIntersectionPoints(Components.ToArray)

        'The rest of this method is a ray-casting algorithm for autocad shapes
        Dim ipts2 As New List(Of PointD)
        ' A ray passing exactly through a joint between two components reports the same point once
        ' for each of them. Counting it twice would flip the odd/even result, so a repeated point
        ' is kept only once.
        For i = 0 To ipts.Count - 1
            Dim bFound As Boolean = False
            If i > 0 Then
                For j = i - 1 To 0 Step -1
                    'If the point already exists then skip it.....we have hit a "vertice".....normally through radii
                    If SharedLibrary.MathHelpers.PointsAreEqual(ipts(i), ipts(j)) Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If Not bFound Then
                ipts2.Add(ipts(i))
            End If
        Next

        'Now reset the actual list of intersection points
        ipts.Clear()
        ipts.AddRange(ipts2)

        'Finally check if the result is valid or not
        If ipts.Count Mod 2 = 0 Then
            'Invalid point....first confirm that the point is NOT on a line, if it is then consider it valid
            For Each cc As IComponent In Components
                ' A point lying on the outline counts as inside, so a boundary point never fails
                ' on the crossing count alone.
                If cc.IsPointOnLine(SourcePoint) Then Return True
            Next
            'Point is OUTSIDE the shape (not on a line either)
            Return False
        Else
            'This point is in line.....check the same point vertically and if it confirms then consider it valid
            Dim v As New VectorComponent
            ' The second ray points along +Y (direction 0.5π) with the same 5000 reach. The point
            ' is inside only when both the horizontal and the vertical ray give an odd count.
            v.GenerateFromMagnitudeAndDirection(5000, 0.5 * Math.PI)
            l = New LineComponent(SourcePoint, v.GetDestinationPoint(SourcePoint), False)
            ipts = l.GetIntersectionPoints(Components.ToArray)

            'The rest of this method is a ray-casting algorithm for autocad shapes
            ipts2.Clear()
            For i = 0 To ipts.Count - 1
                Dim bFound As Boolean = False
                If i > 0 Then
                    For j = i - 1 To 0 Step -1
                        'If the point already exists then skip it.....we have hit a "vertice".....normally through radii
                        If SharedLibrary.MathHelpers.PointsAreEqual(ipts(i), ipts(j)) Then
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
                If Not bFound Then
                    ipts2.Add(ipts(i))
                End If
            Next

            'Now reset the actual list of intersection points
            ipts.Clear()
            ipts.AddRange(ipts2)

            'Finally check if the result is valid or not
            If ipts.Count Mod 2 = 0 Then
                'Invalid point....first confirm that the point is NOT on a line, if it is then consider it valid
                For Each cc As IComponent In Components
                    If cc.IsPointOnLine(SourcePoint) Then Return True
                Next
                'Point is OUTSIDE the shape (not on a line either)
                Return False
            Else
                'If we reach this point then the point is valid in 2 directions then we are good
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns whether a shape is closed or not
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsClosedShape() As Boolean Implements IAdvancedDrawingParametric.IsClosedShape
        ' Each component's start must meet the previous component's end, and the first's start
        ' must meet the last's end. An empty list returns True; a single component must start
        ' where it ends.
        For i As Integer = 0 To Components.Count - 1
            Dim o1 As IComponent = Components(i)
            Dim o2 As IComponent = Nothing

            If i = 0 Then        'We are checking the last component
                o2 = Components.Item(Components.Count - 1)
            Else                 'We are checking all other components
                o2 = Components.Item(i - 1)
            End If

            If Not (SharedLibrary.MathHelpers.PointsAreEqual(o1.StartPoint, o2.EndPoint)) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Compares the StartX..EndX ranges of both shapes. Whether touching edges count is decided by
    ''' GeneralMath.RangesOverlap.
    ''' </summary>
    Public Function OverlapsX(ByVal adp As AAdvacnedDrawingParametric) As Boolean
        Return GeneralMath.RangesOverlap(StartX, EndX, adp.StartX, adp.EndX)
    End Function

    Public Function OverlapsY(ByVal adp As AAdvacnedDrawingParametric) As Boolean
        Return GeneralMath.RangesOverlap(StartY, EndY, adp.StartY, adp.EndY)
    End Function

    ''' <summary>
    ''' Returns 0 when the width is not fixed-sized, so 0 means "not fixed", not a zero width.
    ''' </summary>
    Public Overridable Function GetFixedWidth() As Double
        If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) AndAlso
            GetMeasurementInfo(ExtendedMeasurementTypes.Width).SizingMethod = MeasurementSizingMethods.Fixed Then
            Return Width
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the height is not fixed-sized.
    ''' </summary>
    Public Overridable Function GetFixedHeight() As Double
        If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) AndAlso
            GetMeasurementInfo(ExtendedMeasurementTypes.Height).SizingMethod = MeasurementSizingMethods.Fixed Then
            Return Height
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns 0 for fixed or proportional sizing and 1 for any other method, and stores the result
    ''' in LastEqualSizingWidthCount.
    ''' </summary>
    Public Overridable Function GetEqualSizingWidthCount() As Integer
        Select Case GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width)
            Case MeasurementSizingMethods.Fixed, MeasurementSizingMethods.Proportional
                LastEqualSizingWidthCount = 0
            Case Else
                LastEqualSizingWidthCount = 1
        End Select

        Return LastEqualSizingWidthCount
    End Function

    ''' <summary>
    ''' Same rule for height, stored in LastEqualSizingHeightCount.
    ''' </summary>
    Public Overridable Function GetEqualSizingHeightCount() As Integer
        Select Case GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height)
            Case MeasurementSizingMethods.Fixed, MeasurementSizingMethods.Proportional
                LastEqualSizingHeightCount = 0
            Case Else
                LastEqualSizingHeightCount = 1
        End Select

        Return LastEqualSizingHeightCount
    End Function

    ''' <summary>
    ''' Rounds the position and size values to Tolerance, rounding to nearest. Here the result is
    ''' False only when a child reports False; with CheckRecursively each child is asked to recurse
    ''' too.
    ''' </summary>
    Public Overridable Function CorrectApproximationErrors(Tolerance As Double, CheckRecursively As Boolean) As Boolean _
            Implements IAdvancedDrawingParametric.CorrectApproximationErrors
        Dim bReturn As Boolean = True

        'Recalculate these values to smooth things out a bit
        StartX = SharedLibrary.MathHelpers.Round(StartX, Tolerance, GeneralMath.RoundDirection.Nearest)
        StartY = SharedLibrary.MathHelpers.Round(StartY, Tolerance, GeneralMath.RoundDirection.Nearest)
        Width = SharedLibrary.MathHelpers.Round(Width, Tolerance, GeneralMath.RoundDirection.Nearest)
        Height = SharedLibrary.MathHelpers.Round(Height, Tolerance, GeneralMath.RoundDirection.Nearest)
        ShortSide = SharedLibrary.MathHelpers.Round(ShortSide, Tolerance, GeneralMath.RoundDirection.Nearest)
        HeadLength = SharedLibrary.MathHelpers.Round(HeadLength, Tolerance, GeneralMath.RoundDirection.Nearest)
        Radius = SharedLibrary.MathHelpers.Round(Radius, Tolerance, GeneralMath.RoundDirection.Nearest)
        MinorRadius = SharedLibrary.MathHelpers.Round(MinorRadius, Tolerance, GeneralMath.RoundDirection.Nearest)
        MajorRadius = SharedLibrary.MathHelpers.Round(MajorRadius, Tolerance, GeneralMath.RoundDirection.Nearest)

        'Check all of the children if instructed to do so
        If CheckRecursively Then
            For Each oADP As AAdvacnedDrawingParametric In GetChildADPs(True)
                If Not oADP.CorrectApproximationErrors(Tolerance, True) Then bReturn = False
            Next
        End If

        Return bReturn
    End Function

#End Region

    Protected Overridable Function IsManagingShape() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True when any ancestor manages the shape; a shape with no parent is not managed. In this
    ''' class IsManagingShape always returns False.
    ''' </summary>
    Protected Overridable Function IsShapeManaged() As Boolean
        If ParentADP IsNot Nothing Then
            If ParentADP.IsManagingShape() Then Return True
            Return ParentADP.IsShapeManaged()
        End If

        Return False
    End Function

#Region "IsValid() METHODS"
    ''' <summary>
    ''' Only Width, Height and ShortSide are checked; any other measurement type returns False. The
    ''' test is exact equality, so 0.0000001 counts as valid.
    ''' </summary>
    Public Overridable Function IsMeasurementValid(mt As ExtendedMeasurementTypes) As Boolean Implements IAdvancedDrawingParametric.IsMeasurementValid
        Dim l As List(Of Double) = GetInvalidValues(mt)
        Select Case mt
            Case ExtendedMeasurementTypes.Width
                If Not l.Contains(Width) Then Return True
            Case ExtendedMeasurementTypes.Height
                If Not l.Contains(Height) Then Return True
            Case ExtendedMeasurementTypes.ShortSide
                If Not l.Contains(ShortSide) Then Return True
        End Select
        Return False
    End Function

    Public Overridable Function IsMeasurementValid(mt As ExtendedMeasurementTypes, fValue As Double) As Boolean
        Dim l As List(Of Double) = GetInvalidValues(mt)
        If Not l.Contains(fValue) Then Return True
        Return False
    End Function

    ''' <summary>
    '''Returns a list of values for measurements that can be considered invalid
    ''' </summary>
    Public Overridable Function GetInvalidValues(mt As ExtendedMeasurementTypes) As List(Of Double)
        ' A new list is built on every call, so callers may add to it and overrides can extend it
        ' with further values.
        Dim l As New List(Of Double)
        l.Add(0)                'Zero is considered invalid
        l.Add(-1)               'Negative 1 is considered invalid....this is the value used to indicate that the measurement value is not valid

        Return l
    End Function
#End Region

#Region " Limitation Methods "

    ''' <summary>
    ''' Builds a new list on every call, with this shape's limitations first and then those of each
    ''' adorner. The stored list is not altered.
    ''' </summary>
    Public Overridable Function GetAllLimitations() As LimitationList Implements IMessageLogger.GetAllLimitations
        Dim fullLimitationList As New LimitationList

        If Limitations IsNot Nothing Then
            fullLimitationList.AddRange(Limitations)
        End If

        For Each adorner As AADPAdorner In Adorners.Values
            fullLimitationList.AddRange(adorner.GetAllLimitations())
        Next

        Return fullLimitationList
    End Function

    Public Sub AddLimitation(ByVal limitationMessage As String, ByVal limitationLevel As LimitationLevels,
                             ByVal source As Object, ByVal limitationType As LimitationTypes) _
            Implements IMessageLogger.AddLimitation

        ' The list is created on the first add, so Limitations stays Nothing until then. A
        ' limitation with the same message, level, type and the very same source instance is
        ' ignored. A different source object with equal content is still added.
        If Limitations Is Nothing Then
            Limitations = New LimitationList(1)
        Else
            For Each existingLimitation As Limitations In Limitations
                If existingLimitation.Message = limitationMessage AndAlso
                        existingLimitation.LimitationLevel = limitationLevel AndAlso
                        existingLimitation.LimitationType = limitationType AndAlso
                        existingLimitation.ReferenceToSource Is source Then
                    'This limitation has already been added
                    Exit Sub
                End If
            Next
        End If

        Limitations.Add(New Limitations With {.LimitationLevel = limitationLevel,
                        .LimitationType = limitationType, .Message = limitationMessage,
                        .ReferenceToSource = source})
    End Sub

    ''' <summary>
    ''' Uses the translated text for messageId when data access can be found; otherwise
    ''' limitationMessage is stored as given.
    ''' </summary>
    Public Sub AddLimitation(ByVal messageId As Integer, ByVal limitationMessage As String,
                             ByVal limitationLevel As LimitationLevels, Optional ByVal source As Object = Nothing,
                             Optional ByVal limitationType As LimitationTypes = LimitationTypes.None)
        Dim dataAccess As WeltaRia.Data.IDataAccess = Me.GetDataAccess()
        If dataAccess IsNot Nothing Then
            limitationMessage = dataAccess.GetStandardPKMessageTranslation(messageId, limitationMessage)
        End If

        AddLimitation(limitationMessage, limitationLevel, source, limitationType)
    End Sub

    ''' <summary>
    ''' Owners are checked in this order: window, window group, window set, then the first window of
    ''' the mull. Only the first owner that is set is asked. If its DataAccess is Nothing, the
    ''' search moves to ParentADP and then ParentParametric, not to the other owners. Returns
    ''' Nothing when none supplies one.
    ''' </summary>
    Public Overridable Function GetDataAccess() As WeltaRia.Data.IDataAccess
        Dim DataAccess As WeltaRia.Data.IDataAccess = Nothing

        If Me.AssignedWindow IsNot Nothing Then
            DataAccess = Me.AssignedWindow.DataAccess
        ElseIf Me.AssignedWindowGroup IsNot Nothing Then
            DataAccess = Me.AssignedWindowGroup.DataAccess
        ElseIf Me.AssignedWindowset IsNot Nothing Then
            DataAccess = Me.AssignedWindowset.DataAccess
        ElseIf Me.AssignedMull IsNot Nothing Then
            Dim oWindows As WindowList = SharedLibrary.GetAllWindowsInMull(Me.AssignedMull)
            ' A nonzero count converts to True; an empty mull gives no data access.
            If oWindows.Count Then
                DataAccess = oWindows.Item(0).DataAccess
            End If
        End If
        If DataAccess Is Nothing AndAlso ParentADP IsNot Nothing Then
            DataAccess = ParentADP.GetDataAccess()
        End If
        If DataAccess Is Nothing AndAlso ParentParametric IsNot Nothing Then
            DataAccess = ParentParametric.GetDataAccess()
        End If

        Return DataAccess
    End Function

#End Region

#Region "Log Entry Methods"
    Public Overridable Sub AddPkLogEntry(ByVal entry As AdpHistoryEntry)
        ' Base class does nothing, derived classes should add this history entry to their local history collection.
    End Sub

    ''' <summary>
    ''' When memberName is omitted, the compiler fills in the name of the calling member.
    ''' </summary>
    Public Overridable Function CreatePkLogEntry(ByVal context As String, ByVal message As String,
                                                 <System.Runtime.CompilerServices.CallerMemberName> Optional ByVal memberName As String = Nothing) As AdpHistoryEntry
        Return New AdpHistoryEntry(context, memberName, message)
    End Function

    Public Overridable Function CreatePkLogSyncEntry(ByVal context As String, ByVal message As String,
                                                     ByVal oldValue As String, ByVal newValue As String,
                                                     <System.Runtime.CompilerServices.CallerMemberName> Optional ByVal memberName As String = Nothing) As AdpSyncHistoryEntry
        Return New AdpSyncHistoryEntry(context, memberName, message, oldValue, newValue)
    End Function
#End Region

#Region "Shared FENMERO Tracing Methods"

    ''' <summary>
    ''' Values are rounded to 4 decimals for the trace text. A null ADP gives FromWhere followed by
    ''' " Null".
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_ADP(oADP As AAdvacnedDrawingParametric, FromWhere As String) As String
        If oADP Is Nothing Then Return FromWhere & " Null"

        Return String.Format(FromWhere & ", Shape: '{0}' SubUnitType: '{1}' StartX: '{2}' Width: '{3}' StartY: '{4}' Height: '{5}' Radius: '{6}' XAxis: '{7}' YAxis: '{8}'",
                            oADP.Shape, oADP.SubUnitType, Math.Round(oADP.StartX, 4), Math.Round(oADP.Width, 4), Math.Round(oADP.StartY, 4), Math.Round(oADP.Height, 4),
                             Math.Round(oADP.Radius, 4), Math.Round(oADP.XAxis, 4), Math.Round(oADP.YAxis, 4))

    End Function

    ''' <summary>
    ''' FromWhere appears only in the null result. Otherwise the text is one line per component,
    ''' joined with CR LF.
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_ADPComponents(oADP As AAdvacnedDrawingParametric, FromWhere As String) As String
        If oADP Is Nothing OrElse oADP.Components Is Nothing Then Return FromWhere & " Null"

        Dim ComponentString As String = ""
        For Each oComp As IComponent In oADP.Components
            If ComponentString.Length > 0 Then ComponentString &= vbCrLf
            ComponentString &= FENMEROTrace_ReportInfo_IComponent(oComp)
        Next

        Return ComponentString
    End Function

    Public Function FENMEROTrace_ReportInfo_Bounds(oBounds As BoundsD, FromWhere As String) As String

        Return String.Format(FromWhere & " Bounds Left: '{0}' Right: '{1}' Top: '{2}' Bottom: '{3}'",
                             Math.Round(oBounds.Left, 4), Math.Round(oBounds.Right, 4), Math.Round(oBounds.Top, 4), Math.Round(oBounds.Bottom, 4))
    End Function

    Public Function FENMEROTrace_ReportInfo_GeneralShapeParametric(oADP As GeneralShapeParametric, FromWhere As String) As String
        If oADP Is Nothing Then Return FromWhere & " Null"

        Return String.Format(FromWhere & ", Shape: '{0}' SubUnitType: '{1}' StartX: '{2}' Width: '{3}' StartY: '{4}' Height: '{5}' Radius: '{6}' XAxis: '{7}' YAxis: '{8}'",
                             oADP.Shape, oADP.SubUnitType, Math.Round(oADP.StartX, 4), Math.Round(oADP.Width, 4), Math.Round(oADP.StartY, 4), Math.Round(oADP.Height, 4),
                             Math.Round(oADP.Radius, 4), Math.Round(oADP.XAxis, 4), Math.Round(oADP.YAxis, 4))

    End Function
    ''' <summary>
    ''' FromWhere appears only in the null result.
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_GrooveCalcSpecs(oCalcSpecs As GrooveAdornerCalculationSpecifications, FromWhere As String) As String
        If oCalcSpecs Is Nothing Then Return FromWhere & " Null"
        'DivisionSizeOffset=6.0000 DrawGrooveToOffset=0.000 DesiredSpacing=8.0 GrooveCount=252 GrooveMinDistance=0.020 GrooveThickness=0.125 GrooveSpacing=0.020
        Return String.Format("DivisionSizeOffset={0}, DrawGrooveToOffset={1}, DesiredSpacing={2}, GrooveCount={3}, GrooveMinDistance={4}, GrooveThickness={5}, GrooveSpacing={6}",
                    Math.Round(oCalcSpecs.DivisionSizeOffset, 4), _
                    Math.Round(oCalcSpecs.DrawGrooveToOffset, 4), _
                    Math.Round(oCalcSpecs.DesiredSpacing, 4), _
                    Math.Round(oCalcSpecs.GrooveCount, 4), _
                    Math.Round(oCalcSpecs.GrooveMinDistance, 4), _
                    Math.Round(oCalcSpecs.GrooveThickness, 4), _
                    Math.Round(oCalcSpecs.GrooveSpacing, 4))
    End Function

    ''' <summary>
    ''' The count header always comes first, so every groove entry starts on its own line. A null
    ''' entry is listed as "Null".
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_GrooveList(GrooveADPList As List(Of AAdvacnedDrawingParametric), FromWhere As String) As String
        If GrooveADPList Is Nothing Then Return FromWhere & " Null"
        Dim ListString As String = FromWhere & String.Format(" Groove Count={0}", GrooveADPList.Count)
        For Each groovAdp As AAdvacnedDrawingParametric In GrooveADPList
            Dim adpInfoString As String
            If groovAdp Is Nothing Then
                adpInfoString = "Null"
            Else
                adpInfoString = String.Format("ADP Info:  Shape: '{0}' SubUnitType: '{1}' StartX: '{2}' Width: '{3}' StartY: '{4}' Height: '{5}' Radius: '{6}' Facing: '{7}' XAxis: '{8}' YAxis: '{9}'",
                            groovAdp.Shape, groovAdp.SubUnitType, Math.Round(groovAdp.StartX, 4), Math.Round(groovAdp.Width, 4), Math.Round(groovAdp.StartY, 4), Math.Round(groovAdp.Height, 4),
                             Math.Round(groovAdp.Radius, 4), Math.Round(groovAdp.Facing, 4), Math.Round(groovAdp.XAxis, 4), Math.Round(groovAdp.YAxis, 4))
            End If

            If ListString.Length > 0 Then ListString &= vbCrLf
            ListString &= adpInfoString
        Next

        Return ListString
    End Function

    ''' <summary>
    ''' Lines report their ends and length, arcs only their centre and radius. Any other type
    ''' reports its ComponentTypes name.
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_IComponent(oComponent As IComponent) As String
        If oComponent Is Nothing Then Return "Null"

        Dim oLineComponent As LineComponent = TryCast(oComponent, LineComponent)
        Dim oRadiusComponent As RadiusComponent = TryCast(oComponent, RadiusComponent)

        If oLineComponent IsNot Nothing Then
            Return String.Format("StartPoint=({0},{1}), EndPoint=({2},{3}), Length={4}",
                                math.Round(oLineComponent.StartPoint.X, 4),
                                math.Round(oLineComponent.StartPoint.Y, 4),
                                math.Round(oLineComponent.EndPoint.X, 4),
                                math.Round(oLineComponent.EndPoint.Y, 4),
                                math.Round(oLineComponent.Length, 4))
        ElseIf oRadiusComponent IsNot Nothing Then
            Return String.Format("CenterPoint=({0},{1}), Radius={2}",
                                math.Round(oRadiusComponent.CenterPoint.X, 4),
                                math.Round(oRadiusComponent.CenterPoint.Y, 4),
                                math.Round(oRadiusComponent.Radius, 4))
        Else
            Return ComponentTypes.GetName(GetType(ComponentTypes), oComponent.ComponentType)
        End If



    End Function

#End Region

End Class
