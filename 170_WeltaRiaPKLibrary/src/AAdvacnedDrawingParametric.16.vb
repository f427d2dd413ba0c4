Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports ZALDETIA.DataObjects
Imports System.ComponentModel

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raises the SyncingToAssignedDimension Event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property being set</param>
    ''' <param name="TargetDimension">The Dimension being set</param>
    ''' <param name="Handled">If the event was handled</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnSyncingToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension, ByRef Handled As Boolean)
        Dim evtData As New DimensionSyncEventArgs(PropertyName, TargetDimension)

        RaiseEvent SyncingToAssignedDimension(Me, evtData)

        ' Handled is overwritten with the value left after all handlers ran; the value passed in
        ' is ignored.
        Handled = evtData.Handled
    End Sub
    ''' <summary>
    ''' Raises the SyncingToAssignedQuestion Event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property being set</param>
    ''' <param name="TargetQuestion">The Question being set</param>
    ''' <param name="Handled">If the event was handled</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnSyncingToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question, ByRef Handled As Boolean)
        Dim evtData As New QuestionSyncEventArgs(PropertyName, TargetQuestion)

        RaiseEvent SyncingToAssignedQuestion(Me, evtData)

        Handled = evtData.Handled
    End Sub
    ''' <summary>
    ''' Raises the SyncingToAssignedOther Event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property being set</param>
    ''' <param name="TargetObject">The object being set</param>
    ''' <param name="Handled">If the event was handled</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnSyncingToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object, ByRef Handled As Boolean)
        Dim evtData As New OtherSyncEventArgs(PropertyName, TargetObject)

        RaiseEvent SyncingToAssignedOther(Me, evtData)

        Handled = evtData.Handled
    End Sub

    ''' <summary>
    ''' Raises the DeterminingSyncingRequiredForDimension event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property that might change</param>
    ''' <param name="TargetDimension">The Dimension being checked</param>
    ''' <param name="Handled">Determines if the process that requests to raise the event handled it's default actions for determining syncing</param>
    ''' <param name="SyncRequired">Determines if syncing is required for the provided dimension</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnDeterminingSyncingRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension, ByRef Handled As Boolean, ByRef SyncRequired As Boolean)
        Dim evtData As New DeterminingDimensionSyncRequiredEventArgs(PropertyName, TargetDimension)

        RaiseEvent DeterminingSyncingRequiredForDimension(Me, evtData)

        ' Both outputs are copied back after the handlers ran; the values passed in are ignored.
        Handled = evtData.Handled
        SyncRequired = evtData.SyncRequired
    End Sub
    ''' <summary>
    ''' Raises the DeterminingSyncingRequiredForQuestion event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property that might change</param>
    ''' <param name="TargetQuestion">The Question being checked</param>
    ''' <param name="Handled">Determines if the process that requests to raise the event handled it's default actions for determining syncing</param>
    ''' <param name="SyncRequired">Determines if syncing is required for the provided question</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnDeterminingSyncingRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question, ByRef Handled As Boolean, ByRef SyncRequired As Boolean)
        Dim evtData As New DeterminingQuestionSyncRequiredEventArgs(PropertyName, TargetQuestion)

        RaiseEvent DeterminingSyncingRequiredForQuestion(Me, evtData)

        Handled = evtData.Handled
        SyncRequired = evtData.SyncRequired
    End Sub
    ''' <summary>
    ''' Raises the DeterminingSyncingRequiredForOther event
    ''' </summary>
    ''' <param name="PropertyName">Name of the property that might change</param>
    ''' <param name="TargetObject">The object being checked</param>
    ''' <param name="Handled">Determines if the process that requests to raise the event handled it's default actions for determining syncing</param>
    ''' <param name="SyncRequired">Determines if syncing is required for the provided object</param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnDeterminingSyncingRequiredForOther(ByVal PropertyName As String, ByVal TargetObject As Object, ByRef Handled As Boolean, ByRef SyncRequired As Boolean)
        Dim evtData As New DeterminingOtherSyncRequiredEventArgs(PropertyName, TargetObject)

        RaiseEvent DeterminingSyncingRequiredForOther(Me, evtData)

        Handled = evtData.Handled
        SyncRequired = evtData.SyncRequired
    End Sub

    ''' <summary>
    ''' Returns the smallest rectangular bounds containing this parametric advanced drawing
    ''' Only works when Width and Height are set
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetBoundingShape() As GeneralShapeParametric
        Dim RetParametric As New GeneralShapeParametric

        RetParametric.Shape = ExtendedShapes.Rectangle
        RetParametric.StartX = Me.StartX
        RetParametric.StartY = Me.StartY
        RetParametric.Width = Me.Width
        RetParametric.Height = Me.Height
        RetParametric.Recalculate()

        Return RetParametric
    End Function

    ''' <summary>
    ''' Generates a parametric based on the "square-bounds" of the current parametric.
    ''' Uses the internally stored bounds, not the actual calculated bounds
    ''' </summary>
    ''' <returns>GeneralShapeParametric object consisting of only rectangle components</returns>
    ''' <remarks></remarks>
    Public Function GenerateBoundsParametric() As AAdvacnedDrawingParametric
        Dim RetParametric As New GeneralShapeParametric

        DirectCast(RetParametric, AAdvacnedDrawingParametric).CopyFromExisting(Me)
        RetParametric.GenerateComponentsFromShape(ExtendedShapes.Rectangle)

        Return RetParametric
    End Function

    ''' <summary>
    ''' Gets a point array containing all distinct start and end points of all components
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllVerticies() As PointD()
        Return GetAllVerticies(False, 0)
    End Function
    ''' <summary>
    ''' Gets a point array containing all distinct start and end points of all components
    ''' </summary>
    ''' <returns></returns>
    ''' <param name="SegmentizeRadiusComponents">Breaks any radius component into a number of sub line components</param>
    ''' <param name="SegmentizeCount">The number of sub components to break down the radial component into.  0 = One component for every degree</param>
    ''' <remarks></remarks>
    Public Function GetAllVerticies(ByVal SegmentizeRadiusComponents As Boolean, ByVal SegmentizeCount As Integer) As PointD()
        Dim lRetList As New List(Of PointD)
        Dim clTempComponents As List(Of IComponent)
        Dim bReturnCenter As Boolean = True
        clTempComponents = Me.Components

        'Check for a single radius component, representing a full circular parametric
        If SegmentizeRadiusComponents = False AndAlso clTempComponents.Count = 1 Then
            ' A lone component whose ends meet within 0.001 on both axes leaves bReturnCenter
            ' False, so the result is an empty array. SegmentizeRadiusComponents only switches
            ' this check off; radius components are expanded into polyline points either way.
            If Math.Abs(clTempComponents(0).StartPoint.X - clTempComponents(0).EndPoint.X) < 0.001 And Math.Abs(clTempComponents(0).StartPoint.Y - clTempComponents(0).EndPoint.Y) < 0.001 Then
                bReturnCenter = False
                'Single Component arc.  Do not return center point
            End If
        End If

        If bReturnCenter Then
            For iCompCount As Integer = 0 To clTempComponents.Count - 1
                ' Component 0 contributes its start and end, middle components only their end, and
                ' the last component neither, as its end is taken to be the first start point. A
                ' closed rectangle of four lines gives four points. An open chain loses its final
                ' end point.
                If iCompCount = 0 Then
                    lRetList.Add(clTempComponents(iCompCount).StartPoint)
                End If
                If clTempComponents(iCompCount).ComponentType = ComponentTypes.Radius Then
                    Dim tVerticies() As LineComponent = DirectCast(clTempComponents(iCompCount), RadiusComponent).ConvertToPolyLine(SegmentizeCount)

                    ' Every polyline segment end except the last is an interior arc point. The
                    ' last one equals the arc's own end, which the rule below handles.
                    For iLineConvert As Integer = CInt(0) To (tVerticies.Length - 1)
                        If iLineConvert < tVerticies.Length - 1 Then
                            lRetList.Add(tVerticies(iLineConvert).EndPoint)
                        End If
                    Next
                End If
                If iCompCount = 0 Then
                    lRetList.Add(clTempComponents(iCompCount).EndPoint)
                ElseIf iCompCount < clTempComponents.Count - 1 Then
                    lRetList.Add(clTempComponents(iCompCount).EndPoint)
                End If
            Next
        End If

        Return lRetList.ToArray
    End Function
    ''' <summary>
    ''' Gets a dictionary of verticies and the components that hit it
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllVertexComponentParings() As Dictionary(Of PointD, List(Of IComponent))
        ' Keys are the first exact point seen, and later endpoints within 0.001 on both axes join
        ' that key. A component whose start and end meet the same key, such as a closed arc, is
        ' listed there twice. A closed rectangle of four lines gives four keys with two components
        ' each.
        Dim kChain As New Dictionary(Of PointD, List(Of IComponent))
        Dim bFound As Boolean
        For Each oComponent As IComponent In Me.Components
            'find connected verticies
            bFound = False
            For Each kEntry As KeyValuePair(Of PointD, List(Of IComponent)) In kChain
                If Math.Abs(oComponent.StartPoint.X - kEntry.Key.X) < 0.001 And Math.Abs(oComponent.StartPoint.Y - kEntry.Key.Y) < 0.001 Then
                    bFound = True
                    kEntry.Value.Add(oComponent)
                End If
            Next
            ' New keys are added only after the scan of kChain ends, since adding to a Dictionary
            ' while it is enumerated throws. Adding to an entry's list inside the scan is allowed
            ' because only that list changes.
            If Not bFound Then kChain.Add(oComponent.StartPoint, New List(Of IComponent)(New IComponent() {oComponent}))

            bFound = False
            For Each kEntry As KeyValuePair(Of PointD, List(Of IComponent)) In kChain
                If Math.Abs(oComponent.EndPoint.X - kEntry.Key.X) < 0.001 And Math.Abs(oComponent.EndPoint.Y - kEntry.Key.Y) < 0.001 Then
                    bFound = True
                    kEntry.Value.Add(oComponent)
                End If
            Next
            If Not bFound Then kChain.Add(oComponent.EndPoint, New List(Of IComponent)(New IComponent() {oComponent}))
        Next
        Return kChain
    End Function
    ''' <summary>
    ''' Gets all points that makeup the shape
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllPoints() As List(Of PointD)
        Dim lRetList As New List(Of PointD)

        For Each oComponent As IComponent In Me.Components
            ' Points are appended per component, with no merging of shared endpoints here.
            lRetList.AddRange(oComponent.GetAllPoints)
        Next

        Return lRetList
    End Function
    ''' <summary>
    ''' Gets a list of points that intersect with this Parametric
    ''' </summary>
    ''' <param name="CompareParametric">Parametric to comppare</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectionPoints(ByVal CompareParametric As AAdvacnedDrawingParametric) As List(Of PointD)
        Dim lRetPoints As New List(Of PointD)

        'loop through this parametric components
        For Each oCompComponent As IComponent In Me.Components
            'loop through the other parametric
            For Each oExistingComponents As IComponent In CompareParametric.Components
                'get the intersection points
                Dim lIntPoints As List(Of PointD) = oCompComponent.GetIntersectionPoints(oExistingComponents)

                'find distinct pts
                For Each pIntPoint As PointD In lIntPoints
                    ' bNewPt becomes True when the point already matches a kept one within 0.001
                    ' on both axes. Only unmatched points are appended, so the first copy found is
                    ' the one returned.
                    Dim bNewPt As Boolean = False
                    For Each pRetPt As PointD In lRetPoints
                        If Math.Abs(pIntPoint.X - pRetPt.X) < 0.001 And Math.Abs(pIntPoint.Y - pRetPt.Y) < 0.001 Then
                            bNewPt = True
                            Exit For
                        End If
                    Next
                    'New point.  Add new point to list
                    If Not bNewPt Then
                        lRetPoints.Add(pIntPoint)
                    End If
                Next
            Next
        Next


        Return lRetPoints
    End Function
    ''' <summary>
    ''' Sorts all components clockwise
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SortComponentsClockwise()
        If Me.Components.Count > 0 Then
            Dim lSortedComponents As New List(Of IComponent)
            ' This starts above any real coordinate, so the first endpoint seen replaces it. The
            ' scan keeps the endpoint with the smallest X, breaking ties within 0.001 by the
            ' smallest Y. It also collects every component touching that point.
            Dim ptFirstPoint As PointD = New PointD(Single.MaxValue, Single.MaxValue)
            Dim lFirstPointComponents As New List(Of IComponent)
            Dim iCount As Integer
            Dim oFirstComponent As IComponent = Nothing
            Dim oSecondComponent As IComponent = Nothing

            For Each oComponent As IComponent In Me.Components
                If Math.Abs(oComponent.StartPoint.X - ptFirstPoint.X) < 0.001 Then
                    If Math.Abs(oComponent.StartPoint.Y - ptFirstPoint.Y) < 0.001 Then
                        'same point.  add
                        lFirstPointComponents.Add(oComponent)
                    ElseIf oComponent.StartPoint.Y < ptFirstPoint.Y Then
                        ptFirstPoint = oComponent.StartPoint
                        lFirstPointComponents.Clear()
                        lFirstPointComponents.Add(oComponent)
                    End If
                ElseIf oComponent.StartPoint.X < ptFirstPoint.X Then
                    ptFirstPoint = oComponent.StartPoint
                    lFirstPointComponents.Clear()
                    lFirstPointComponents.Add(oComponent)
                End If
                If Math.Abs(oComponent.EndPoint.X - ptFirstPoint.X) < 0.001 Then
                    If Math.Abs(oComponent.EndPoint.Y - ptFirstPoint.Y) < 0.001 Then
                        'same point.  add
                        lFirstPointComponents.Add(oComponent)
                    ElseIf oComponent.EndPoint.Y < ptFirstPoint.Y Then
                        ptFirstPoint = oComponent.EndPoint
                        lFirstPointComponents.Clear()
                        lFirstPointComponents.Add(oComponent)
                    End If
                ElseIf oComponent.EndPoint.X < ptFirstPoint.X Then
                    ptFirstPoint = oComponent.EndPoint
                    lFirstPointComponents.Clear()
                    lFirstPointComponents.Add(oComponent)
                End If
            Next

            'determine rotation order
            If lFirstPointComponents.Count = 2 Then
                'we have two components both hitting ptFirstPoint
                Dim vFirstVector As New VectorComponent
                Dim vSecondVector As New VectorComponent
                Dim dFirstDirection As Double = 0
                Dim dSecondDirection As Double = 0
                'get vectors
                Select Case lFirstPointComponents.Item(0).ComponentType
                    Case ComponentTypes.Line
                        If Math.Abs(lFirstPointComponents.Item(0).StartPoint.X - ptFirstPoint.X) < 0.001 And Math.Abs(lFirstPointComponents.Item(0).StartPoint.Y - ptFirstPoint.Y) < 0.001 Then
                            vFirstVector.GenerateFromStartPointEndPoint(lFirstPointComponents.Item(0).StartPoint, lFirstPointComponents.Item(0).EndPoint)
                        Else
                            vFirstVector.GenerateFromStartPointEndPoint(lFirstPointComponents.Item(0).EndPoint, lFirstPointComponents.Item(0).StartPoint)
                        End If
                    Case ComponentTypes.Radius
                        ' The arc's tangent at an end is a quarter turn from the angle to that
                        ' end. The sign follows whether the angles rise or fall as the arc leaves
                        ' ptFirstPoint, so the vector points along the arc away from that point.
                        ' Only its Direction is read later, so the Radius magnitude does not
                        ' matter.
                        Dim dCompensationAngle As Double
                        'start the vector at the radius * sign for the sweep angle / 2
                        If Math.Abs(lFirstPointComponents.Item(0).StartPoint.X - ptFirstPoint.X) < 0.001 And Math.Abs(lFirstPointComponents.Item(0).StartPoint.Y - ptFirstPoint.Y) < 0.001 Then
                            If DirectCast(lFirstPointComponents.Item(0), RadiusComponent).StartAngle - DirectCast(lFirstPointComponents.Item(0), RadiusComponent).EndAngle < 0 Then
                                dCompensationAngle = Math.PI / 2
                            Else
                                dCompensationAngle = -Math.PI / 2
                            End If
                            vFirstVector.GenerateFromMagnitudeAndDirection(DirectCast(lFirstPointComponents.Item(0), RadiusComponent).Radius, DirectCast(lFirstPointComponents.Item(0), RadiusComponent).StartAngle + dCompensationAngle)
                        Else
                            ' Seen from the end point, the arc runs from EndAngle back toward
                            ' StartAngle, so the difference is taken the other way round.
                            If DirectCast(lFirstPointComponents.Item(0), RadiusComponent).EndAngle - DirectCast(lFirstPointComponents.Item(0), RadiusComponent).StartAngle < 0 Then
                                dCompensationAngle = Math.PI / 2
                            Else
                                dCompensationAngle = -Math.PI / 2
                            End If
                            vFirstVector.GenerateFromMagnitudeAndDirection(DirectCast(lFirstPointComponents.Item(0), RadiusComponent).Radius, DirectCast(lFirstPointComponents.Item(0), RadiusComponent).EndAngle + dCompensationAngle)
                        End If
                End Select
                Select Case lFirstPointComponents.Item(1).ComponentType
                    Case ComponentTypes.Line
                        If Math.Abs(lFirstPointComponents.Item(1).StartPoint.X - ptFirstPoint.X) < 0.001 And Math.Abs(lFirstPointComponents.Item(1).StartPoint.Y - ptFirstPoint.Y) < 0.001 Then
                            vSecondVector.GenerateFromStartPointEndPoint(lFirstPointComponents.Item(1).StartPoint, lFirstPointComponents.Item(1).EndPoint)
                        Else
                            vSecondVector.GenerateFromStartPointEndPoint(lFirstPointComponents.Item(1).EndPoint, lFirstPointComponents.Item(1).StartPoint)
                        End If
                    Case ComponentTypes.Radius
                        Dim dCompensationAngle As Double
                        If Math.Abs(lFirstPointComponents.Item(1).StartPoint.X - ptFirstPoint.X) < 0.001 And Math.Abs(lFirstPointComponents.Item(1).StartPoint.Y - ptFirstPoint.Y) < 0.001 Then
                            If DirectCast(lFirstPointComponents.Item(1), RadiusComponent).StartAngle - DirectCast(lFirstPointComponents.Item(1), RadiusComponent).EndAngle < 0 Then
                                dCompensationAngle = Math.PI / 2
                            Else
                                dCompensationAngle = -Math.PI / 2
                            End If
                            vSecondVector.GenerateFromMagnitudeAndDirection(DirectCast(lFirstPointComponents.Item(1), RadiusComponent).Radius, DirectCast(lFirstPointComponents.Item(1), RadiusComponent).StartAngle + dCompensationAngle)
                        Else
                            If DirectCast(lFirstPointComponents.Item(1), RadiusComponent).EndAngle - DirectCast(lFirstPointComponents.Item(1), RadiusComponent).StartAngle < 0 Then
                                dCompensationAngle = Math.PI / 2
                            Else
                                dCompensationAngle = -Math.PI / 2
                            End If
                            vSecondVector.GenerateFromMagnitudeAndDirection(DirectCast(lFirstPointComponents.Item(1), RadiusComponent).Radius, DirectCast(lFirstPointComponents.Item(1), RadiusComponent).EndAngle + dCompensationAngle)
                        End If
                End Select

                ' Directions above π are moved down a full turn so both lie in one range; for
                ' example, 3π/2 becomes -π/2. The component with the larger direction then starts
                ' the walk, and equal directions pick item 0.
                dFirstDirection = vFirstVector.Direction
                dSecondDirection = vSecondVector.Direction
                'adjust down larger than 180
                If dFirstDirection > Math.PI Then dFirstDirection -= 2 * Math.PI
                If dSecondDirection > Math.PI Then dSecondDirection -= 2 * Math.PI
                'break ties where first point is 0 (due North)
                If dSecondDirection > dFirstDirection Then
                    oSecondComponent = lFirstPointComponents.Item(1)
                Else
                    oSecondComponent = lFirstPointComponents.Item(0)
                End If
            End If
            ' oSecondComponent is only set when exactly two components meet the first point. With
            ' one, or with three or more, the method returns without reordering Components. An
            ' empty list is skipped by the outer check.
            If Not IsNothing(oSecondComponent) Then
                'routine to ensure that the first given components by rote start at the ptFirstCoordinate
                Select Case oSecondComponent.ComponentType
                    Case ComponentTypes.Line
                        Dim sVector As VectorComponent = DirectCast(oSecondComponent, LineComponent).GetVector
                        Dim sTestVector As New VectorComponent
                        Dim dAngleToCompare As Double = sVector.Direction

                        If Math.Abs(ptFirstPoint.X - oSecondComponent.StartPoint.X) < 0.001 And Math.Abs(ptFirstPoint.Y - oSecondComponent.StartPoint.Y) < 0.001 Then
                            sTestVector.GenerateFromStartPointEndPoint(ptFirstPoint, oSecondComponent.EndPoint)
                        ElseIf Math.Abs(ptFirstPoint.X - oSecondComponent.EndPoint.X) < 0.001 And Math.Abs(ptFirstPoint.Y - oSecondComponent.EndPoint.Y) < 0.001 Then
                            sTestVector.GenerateFromStartPointEndPoint(ptFirstPoint, oSecondComponent.StartPoint)
                        End If
                        ' sVector is the line as stored, and sTestVector runs from ptFirstPoint to
                        ' the far end. A difference of 0.001 or more means the line currently ends
                        ' at ptFirstPoint, so it is reversed to start there.
                        If Not Math.Abs(dAngleToCompare - sTestVector.Direction) < 0.001 Then 'if about the same direction, don't flip.  if different at all, flip
                            ' The replacement goes into the same index, so later reference checks
                            ' in GetPairedComponent and lSortedComponents see the stored instance.
                            Dim iFirstIndex As Integer = Me.Components.IndexOf(oSecondComponent)
                            oSecondComponent = DirectCast(oSecondComponent, LineComponent).GenerateReverseLine
                            If iFirstIndex >= 0 Then Me.Components.Item(iFirstIndex) = oSecondComponent
                        End If
                    Case ComponentTypes.Radius
                        Dim oRadiusComponent As RadiusComponent = DirectCast(oSecondComponent, RadiusComponent)
                        Dim bFlipped As Boolean = False
                        ' Leaving from the start point, SweepAngle must equal EndAngle -
                        ' StartAngle. Leaving from the end point, it must equal StartAngle -
                        ' EndAngle. For example, StartAngle 0, EndAngle π/2 and SweepAngle π/2
                        ' needs no flip when ptFirstPoint is the start point. It is flipped when
                        ' ptFirstPoint is the end point, where π/2 is compared against -π/2.
                        If Math.Abs(ptFirstPoint.X - oSecondComponent.StartPoint.X) < 0.001 And Math.Abs(ptFirstPoint.Y - oSecondComponent.StartPoint.Y) < 0.001 Then
                            If Not Math.Abs(oRadiusComponent.SweepAngle - (oRadiusComponent.EndAngle - oRadiusComponent.StartAngle)) < 0.0001 Then bFlipped = True
                        ElseIf Math.Abs(ptFirstPoint.X - oSecondComponent.EndPoint.X) < 0.001 And Math.Abs(ptFirstPoint.Y - oSecondComponent.EndPoint.Y) < 0.001 Then
                            If Not Math.Abs(oRadiusComponent.SweepAngle - (oRadiusComponent.StartAngle - oRadiusComponent.EndAngle)) < 0.0001 Then bFlipped = True
                        End If
                        If bFlipped Then
                            Dim iFirstIndex As Integer = Me.Components.IndexOf(oSecondComponent)
                            oSecondComponent = DirectCast(oSecondComponent, RadiusComponent).GenerateReverseLine
                            If iFirstIndex >= 0 Then Me.Components.Item(iFirstIndex) = oSecondComponent
                        End If
                End Select
                lSortedComponents.Add(oSecondComponent)

                ' Each pass appends at most one component, chained from the last one added. If the
                ' chain breaks, or leads back to a component already taken, the remaining passes
                ' find the same result and add nothing. The count check below then fails and the
                ' original order is kept. Reversals already written into Components while
                ' searching stay in place.
                For iCount = 1 To Me.Components.Count - 1
                    Dim oNextComponent As IComponent = GetPairedComponent(lSortedComponents.Item(lSortedComponents.Count - 1))
                    If Not IsNothing(oNextComponent) And (Not lSortedComponents.Contains(oNextComponent)) Then lSortedComponents.Add(oNextComponent)
                Next

                'copy over sorted components
                If lSortedComponents.Count = Me.Components.Count Then
                    ' AutoGenerateComponenets is turned back on afterwards only if it was on
                    ' before, so a False setting is left as found.
                    Dim bIsAutoGenEnabled As Boolean = False
                    If AutoGenerateComponenets Then
                        AutoGenerateComponenets = False
                        bIsAutoGenEnabled = True
                    End If
                    Me.Components.Clear()
                    For Each oComponent As IComponent In lSortedComponents
                        Me.Components.Add(oComponent)
                    Next
                    If bIsAutoGenEnabled Then AutoGenerateComponenets = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the next component in line
    ''' </summary>
    ''' <param name="SourceComponent"></param>
    ''' <returns></returns>
    ''' <remarks>returns nothing if no paired component is found</remarks>
    Private Function GetPairedComponent(ByVal SourceComponent As IComponent) As IComponent
        Dim oRetComponent As IComponent = Nothing
        'first, find a matching StartPoint
        If IsNothing(oRetComponent) Then
            For Each oComponent As IComponent In Me.Components
                If oComponent Is SourceComponent Then Continue For
                ' A component whose start meets SourceComponent's end is preferred and returned
                ' unchanged. Only if none exists is one meeting it end to end taken and reversed.
                ' With several candidates, the first in list order wins.
                If Math.Abs(oComponent.StartPoint.X - SourceComponent.EndPoint.X) < 0.001 And Math.Abs(oComponent.StartPoint.Y - SourceComponent.EndPoint.Y) < 0.001 Then
                    oRetComponent = oComponent
                    Exit For
                End If
            Next
        End If
        If IsNothing(oRetComponent) Then
            Dim iFirstIndex As Integer = -1
            For Each oComponent As IComponent In Me.Components
                If oComponent Is SourceComponent Then Continue For
                ' A component of a type other than Line or Radius is returned here without being
                ' reversed, and iFirstIndex stays -1, so nothing is written back.
                If Math.Abs(oComponent.EndPoint.X - SourceComponent.EndPoint.X) < 0.001 And Math.Abs(oComponent.EndPoint.Y - SourceComponent.EndPoint.Y) < 0.001 Then
                    'need to turn oComponent around
                    Select Case oComponent.ComponentType
                        Case ComponentTypes.Line
                            iFirstIndex = Me.Components.IndexOf(oComponent)
                            oComponent = DirectCast(oComponent, LineComponent).GenerateReverseLine
                        Case ComponentTypes.Radius
                            iFirstIndex = Me.Components.IndexOf(oComponent)
                            oComponent = DirectCast(oComponent, RadiusComponent).GenerateReverseLine
                    End Select
                    oRetComponent = oComponent
                    Exit For
                End If
            Next
            ' The reversed component is written back only after the loop has exited, because
            ' setting an item of the list during its enumeration makes the enumerator throw.
            ' Writing it back keeps the Is checks here and the Contains test in
            ' SortComponentsClockwise pointing at the stored instance.
            If iFirstIndex >= 0 Then Me.Components.Item(iFirstIndex) = oRetComponent
        End If

        Return oRetComponent
    End Function
    ''' <summary>
    ''' Gets rid of gap errors when joining components in alternating drawing styles
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseGapErrors()
        If Me.Components.Count > 0 Then
            For i As Integer = CInt(0) To (Me.Components.Count - 1)
                Dim vNextVertex As IComponent = Nothing
                ' The last component is compared with the first, so the closing joint is checked
                ' too. A single component is compared with itself.
                If i = (Me.Components.Count - 1) Then
                    vNextVertex = Me.Components.Item(0)
                Else
                    vNextVertex = Me.Components.Item(i + 1)
                End If
                ' Only angles are tested, and only EndAngle changes, when the difference is under
                ' 0.0001. A Line, or an arc followed by a Line, is left alone.
                Select Case Me.Components.Item(i).ComponentType
                    Case ComponentTypes.Line

                    Case ComponentTypes.Radius
                        'If the next item is an arc that aligns with the end of the radius component, touching, reset the end angle to the following arcs start angle
                        If vNextVertex.ComponentType = ComponentTypes.Radius Then
                            If Math.Abs(DirectCast(Me.Components.Item(i), RadiusComponent).EndAngle - DirectCast(vNextVertex, RadiusComponent).StartAngle) < 0.0001 Then DirectCast(Me.Components.Item(i), RadiusComponent).EndAngle = DirectCast(vNextVertex, RadiusComponent).StartAngle
                        End If
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Combines components whereever possible, reducing the overall number of components representing the shape
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SimplifyComponents()
        Dim lNewComponents As New List(Of IComponent)
        Dim lComponentsToRemove As New List(Of IComponent)

        'NOTE: This method is in preview and subject to future updates/corrections
        'loop through the components to find similar points, then determine if further action needs to be taken

        For Each oComponent As IComponent In Me.Components
            If lComponentsToRemove.Contains(oComponent) Then Continue For 'if this component was already combined, don't add it yet to the list

            'process according to the component type
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    'first, figure out the direction this line is pointing
                    Dim vFirstVector As New VectorComponent
                    vFirstVector = DirectCast(oComponent, LineComponent).GetVector

                    ' oComponent's ends are updated in place while this scan continues, so one
                    ' pass can absorb a whole run. Lines (0,0)-(1,0), (1,0)-(2,0) and (2,0)-(3,0)
                    ' in that order become one line (0,0)-(3,0), and the other two are removed.
                    ' Lines must agree in AbsoluteDirection within 0.001 and touch within 0.001.
                    For Each oCheckComponent As IComponent In Me.Components
                        If (oComponent Is oCheckComponent) Then Continue For 'the same component is being processed
                        If oCheckComponent.ComponentType <> ComponentTypes.Line Then Continue For 'not the same time of component
                        If lNewComponents.Contains(oCheckComponent) Then Continue For 'already kept in the new list
                        Dim vSecondVector As New VectorComponent
                        vSecondVector = DirectCast(oCheckComponent, LineComponent).GetVector

                        If Math.Abs(oComponent.StartPoint.X - oCheckComponent.EndPoint.X) < 0.001 And Math.Abs(oComponent.StartPoint.Y - oCheckComponent.EndPoint.Y) < 0.001 Then
                            'start point of this line interacts with the end point of another line.  compare that line direction
                            If Math.Abs(vFirstVector.AbsoluteDirection - vSecondVector.AbsoluteDirection) < 0.001 Then
                                'means they have the same direction.  we can combine the components
                                oComponent.StartPoint = oCheckComponent.StartPoint
                                lComponentsToRemove.Add(oCheckComponent)
                            End If
                        ElseIf Math.Abs(oComponent.EndPoint.X - oCheckComponent.StartPoint.X) < 0.001 And Math.Abs(oComponent.EndPoint.Y - oCheckComponent.StartPoint.Y) < 0.001 Then
                            'end point of this line interacts with the start point of another line.  compare that line direction
                            If Math.Abs(vFirstVector.AbsoluteDirection - vSecondVector.AbsoluteDirection) < 0.001 Then
                                'means they have the same direction.  we can combine the components
                                oComponent.EndPoint = oCheckComponent.EndPoint
                                lComponentsToRemove.Add(oCheckComponent)
                            End If
                        End If
                    Next
                Case ComponentTypes.Radius
                    For Each oCheckComponent As IComponent In Me.Components
                        If (oComponent Is oCheckComponent) Then Continue For 'the same component is being processed
                        If oCheckComponent.ComponentType <> ComponentTypes.Radius Then Continue For 'not the same time of component
                        ' Arcs are merged only when the centers and the touching endpoints are
                        ' exactly equal, without the 0.001 tolerance used for lines.
                        If DirectCast(oComponent, RadiusComponent).CenterPoint.X = DirectCast(oCheckComponent, RadiusComponent).CenterPoint.X And DirectCast(oComponent, RadiusComponent).CenterPoint.Y = DirectCast(oCheckComponent, RadiusComponent).CenterPoint.Y Then
                            If DirectCast(oComponent, RadiusComponent).StartPoint.X = DirectCast(oCheckComponent, RadiusComponent).EndPoint.X And DirectCast(oComponent, RadiusComponent).StartPoint.Y = DirectCast(oCheckComponent, RadiusComponent).EndPoint.Y Then
                                'touching start point of component with end point
                                DirectCast(oComponent, RadiusComponent).StartAngle = DirectCast(oCheckComponent, RadiusComponent).StartAngle
                                lComponentsToRemove.Add(oCheckComponent)
                            ElseIf DirectCast(oComponent, RadiusComponent).EndPoint.X = DirectCast(oCheckComponent, RadiusComponent).StartPoint.X And DirectCast(oComponent, RadiusComponent).EndPoint.Y = DirectCast(oCheckComponent, RadiusComponent).StartPoint.Y Then
                                'touching end point of component with start point
                                DirectCast(oComponent, RadiusComponent).EndAngle = DirectCast(oCheckComponent, RadiusComponent).EndAngle
                                lComponentsToRemove.Add(oCheckComponent)
                            End If
                        End If
                    Next
            End Select

            'if still valid, add to the list
            lNewComponents.Add(oComponent)
        Next

        'sync up the newly generated list of components
        Me.Components.Clear()

        ' Components is rebuilt only after both loops finish, since the loops enumerate it.
        For Each oComponent As IComponent In lNewComponents
            Me.Components.Add(oComponent)
        Next

    End Sub
    ''' <summary>
    ''' The base returns a new TwoDimensionalShapeMetadata as constructed, with nothing assigned
    ''' here.
    ''' </summary>
    Public Overridable Function GenerateMetadataInformation() As TwoDimensionalShapeMetadata
        Dim r As New TwoDimensionalShapeMetadata

        Return r
    End Function

    ''' <summary>
    ''' This sets only the backing field; no event is raised here.
    ''' </summary>
    Protected Sub SetWidth(ByVal NewWidth As Double)
        dWidth = NewWidth
    End Sub

    Protected Sub SetHeight(ByVal NewHeight As Double)
        dHeight = NewHeight
    End Sub

    ''' <summary>
    ''' Translates the parametric from one reference point to a new endpoint
    ''' </summary>
    ''' <param name="ReferencePoint"></param>
    ''' <param name="DestinationPoint"></param>
    ''' <remarks></remarks>
    Public Overridable Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD)
        ' When the two points are equal, nothing moves and properties are not recalculated.
        If SharedLibrary.MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then Exit Sub 'blank entry.

        For Each oComponent As IComponent In Me.Components
            'loop through, and adjust components as you go
            oComponent.Translate(ReferencePoint, DestinationPoint)
        Next

        ' This runs once after every component has moved, so properties come from the final
        ' positions.
        RecalcuatePropertiesFromComponents()
    End Sub
    ''' <summary>
    ''' Gets the components scaled by the given factors
    ''' </summary>
    ''' <param name="WidthScaleFactor">The width scale factor</param>
    ''' <param name="HeightScaleFactor">The height scale factor</param>
    ''' <remarks></remarks>
    Public Overridable Function GetScaledComponents(ByVal WidthScaleFactor As Double, ByVal HeightScaleFactor As Double) As IComponent()
        Dim lTransPoints As New List(Of IComponent)
        Dim oTransMatrix As New Matrix

        ' Matrix.Scale scales about the origin, not about StartX/StartY, so factors 2 and 1 map
        ' (3,4) to (6,4). The factors are narrowed to Single.
        oTransMatrix.Scale(CSng(WidthScaleFactor), CSng(HeightScaleFactor))

        For Each oComponent As IComponent In Me.Components
            'loop through, and adjust components as you go
            lTransPoints.Add(oComponent.GetTransformedComponent(oTransMatrix))
        Next
        oTransMatrix.Dispose()

        Return lTransPoints.ToArray
    End Function

    Public Function GetReversedComponents() As IComponent()
        Dim lRetComponents As New List(Of IComponent)

        ' Walking the list backwards and reversing each piece keeps the chain connected in the
        ' opposite direction: A (p0→p1), B (p1→p2) becomes B (p2→p1), A (p1→p0). Components of
        ' other types are left out.
        For i As Integer = Me.Components.Count - 1 To 0 Step -1
            Select Case Me.Components.Item(i).ComponentType
                Case ComponentTypes.Line
                    lRetComponents.Add(DirectCast(Me.Components.Item(i), LineComponent).GenerateReverseLine)
                Case ComponentTypes.Radius
                    lRetComponents.Add(DirectCast(Me.Components.Item(i), RadiusComponent).GenerateReverseLine)
            End Select
        Next

        Return lRetComponents.ToArray
    End Function

    Public Overridable Function IsPointInside(ByVal SourcePoint As PointD) As Boolean
        'Create a line component from the sourcePoint to a point thouroughly outside of the bounds of the map
        '  then use the intersection method to calculate all of the intersections.
        '  if intersections = 0 then it is outside the shape
        '  if intersects = even number it is outside the shape
        '  if intersects = odd number then the point is inside the shape

        Dim lIntersects As List(Of PointD)
        Dim LineSeg As LineComponent
        Dim vDestPoint As PointD
        With SourcePoint
            ' The test ray runs 5000 units in +X from the point, so only crossings within that
            ' reach are counted. An odd count means inside; with no components the count is zero
            ' and the result is False.
            vDestPoint = New PointD(.X + 5000, .Y)
        End With
        LineSeg = New LineComponent(SourcePoint, vDestPoint)

        lIntersects = LineSeg.GetIntersectionPoints(Me.Components.ToArray)

        If lIntersects.Count Mod 2 = 0 Then
            'even number of intersections...returning false
            Return False
        Else
            'odd number of intersections...point is in map object
            Return True
        End If

    End Function

    Public Function OverlapsX(adp As AAdvacnedDrawingParametric) As Boolean
        Return ZALDETIA.CommonLibrary.GeneralMath.RangesOverlap(Me.StartX, Me.EndX, adp.StartX, adp.EndX)
    End Function

    Public Function OverlapsY(adp As AAdvacnedDrawingParametric) As Boolean
        Return ZALDETIA.CommonLibrary.GeneralMath.RangesOverlap(Me.StartY, Me.EndY, adp.StartY, adp.EndY)
    End Function

    Public Class DimensionChangedEventArgs
        Inherits System.EventArgs

        Private sDimensionName As String
        Public Property DimensionName() As String
            Get
                Return Me.sDimensionName
            End Get
            Set(value As String)
                Me.sDimensionName = value
            End Set
        End Property
        Public Sub New()
            ' The default constructor leaves DimensionName as an empty string rather than Nothing.
            Me.sDimensionName = ""
        End Sub
        Public Sub New(ByVal NewDimensionName As String)
            Me.New()
            Me.DimensionName = NewDimensionName
        End Sub
    End Class
    Public Class SubParametricAddedEventArgs
        Inherits System.EventArgs

        Private oParentParametric As AAdvacnedDrawingParametric
        Public Property ParentParametric() As AAdvacnedDrawingParametric
            Get
                Return Me.oParentParametric
            End Get
            Set(value As AAdvacnedDrawingParametric)
                Me.oParentParametric = value
            End Set
        End Property
        Private oNewParametric As AAdvacnedDrawingParametric
        Public Property NewParametric() As AAdvacnedDrawingParametric
            Get
                Return Me.oNewParametric
            End Get
            Set(value As AAdvacnedDrawingParametric)
                Me.oNewParametric = value
            End Set
        End Property

        Public Sub New()
            Me.oParentParametric = Nothing
            Me.oNewParametric = Nothing
        End Sub
        ''' <summary>
        ''' ParentParametric stays Nothing with this overload.
        ''' </summary>
        Public Sub New(ByVal NewNewParametric As AAdvacnedDrawingParametric)
            Me.New()
            Me.NewParametric = NewNewParametric
        End Sub
        Public Sub New(NewParentParametric As AAdvacnedDrawingParametric, ByVal NewNewParametric As AAdvacnedDrawingParametric)
            Me.New()
            Me.NewParametric = NewNewParametric
            Me.ParentParametric = NewParentParametric
        End Sub
    End Class
    Partial Public Class DefaultPropertyRequestedEventArgs
        Inherits System.EventArgs

        Private m_Requestor As AAdvacnedDrawingParametric
        Private m_lRequestedDimensions() As ExtendedMeasurementTypes
        Private m_lRequestedProperties() As String
    End Class
End Class
