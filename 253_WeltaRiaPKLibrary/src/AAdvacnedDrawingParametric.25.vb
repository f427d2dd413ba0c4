Imports WeltaRia.PKLibrary.RenderControl
Imports System.ComponentModel

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region " Events "

#Region " Protected Event Methods "

    ''' <summary>Fires the SubParametricRemoved event.</summary>
    ''' <param name="RemovedParametric">The parametric that was removed.</param>
    Protected Overridable Sub OnSubParametricRemoved(ByVal RemovedParametric As AAdvacnedDrawingParametric)
        Dim _Args As New SubParametricAddedEventArgs(Me, RemovedParametric)
        RaiseEvent SubParametricRemoved(Me, _Args)

        ' A handled removal clears the parametric from both pending lists, so it is reported as
        ' neither added nor removed. An unhandled one is recorded only while tracking is on, and
        ' only once.
        If _Args.Handled Then
            'The add/remove has been taken care of so remove it from the unhandled lists (if that list is being used)
            If UnhandledRemovedChildADPs.Contains(RemovedParametric) = True Then UnhandledRemovedChildADPs.Remove(RemovedParametric)
            If UnhandledAddedChildADPs.Contains(RemovedParametric) = True Then UnhandledAddedChildADPs.Remove(RemovedParametric)
        Else
            'This add wasn't handled by the handler, so add it to the list of add/removed parametrics (if that list is being used)
            If TrackUnhandledRemovedChildADPs Then
                If UnhandledRemovedChildADPs.Contains(RemovedParametric) = False Then UnhandledRemovedChildADPs.Add(RemovedParametric)
            End If
        End If
    End Sub
#End Region

#End Region

#Region "DefaultPropertyRequested Event"

    Protected Overridable Sub OnDefaultPropertyRequested(ByVal ParamArray RequestedDimensions() As ExtendedMeasurementTypes)
        ' Handlers receive an empty parameter array rather than Nothing when no parameter names
        ' are requested.
        RaiseEvent DefaultPropertyRequested(Me, New DefaultPropertyRequestedEventArgs(Me, RequestedDimensions, New String() {}))
    End Sub

    Protected Overridable Sub OnDefaultPropertyRequested(ByVal RequestedDimensions() As ExtendedMeasurementTypes, ByVal RequestedParameters() As String)
        RaiseEvent DefaultPropertyRequested(Me, New DefaultPropertyRequestedEventArgs(Me, RequestedDimensions, RequestedParameters))
    End Sub

#End Region

#Region "Window Events"

#End Region

#Region "Protected Event Methods"

    Protected Overridable Sub OnSyncToWindowRequestedFromRecalculation(ByVal RecalculationSource As AAdvacnedDrawingParametric,
                                                                       ByVal LastRecalculationSource As AAdvacnedDrawingParametric,
                                                                       ByVal RecalculationDirection As RecalculationDirections)
        ' The reason is always Recalculate, and the source, last source and direction are passed
        ' on unchanged in the details.
        RaiseEvent SyncToWindowRequested(Me, New SyncToWindowRequestedEventArgs(SyncToWindowRequestReasons.Recalculate, New RecalculatedRequestReasonDetails(RecalculationSource, LastRecalculationSource, RecalculationDirection)))
    End Sub

    Protected Overridable Sub OnAssignedWindowChanged()
        ' Window, windowset, group and mull assignments exclude each other, so assigning one
        ' clears the other three. Setting this one to Nothing leaves the others alone.
        If AssignedWindow IsNot Nothing Then AssignedWindowset = Nothing : AssignedWindowGroup = Nothing : AssignedMull = Nothing
        ' Bindings are reset before the event is raised, so handlers see the new assignment's
        ' values.
        ResetPropertyBindings()
        RaiseEvent AssignedWindowChanged(Me, New EventArgs)
    End Sub

    Protected Overridable Sub OnAssignedWindowsetChanged()
        If AssignedWindowset IsNot Nothing Then AssignedWindow = Nothing : AssignedWindowGroup = Nothing : AssignedMull = Nothing
        ResetPropertyBindings()
        RaiseEvent AssignedWindowsetChanged(Me, New EventArgs)
    End Sub

    Protected Overridable Sub OnAssignedWindowGroupChanged()
        If AssignedWindowGroup IsNot Nothing Then AssignedWindow = Nothing : AssignedWindowset = Nothing : AssignedMull = Nothing
        ResetPropertyBindings()
        RaiseEvent AssignedWindowGroupChanged(Me, New EventArgs)
    End Sub
    Protected Overridable Sub OnAssignedMullChanged()
        If AssignedMull IsNot Nothing Then AssignedWindow = Nothing : AssignedWindowset = Nothing : AssignedWindowGroup = Nothing
        ResetPropertyBindings()
        RaiseEvent AssignedMullChanged(Me, New EventArgs)
    End Sub

#End Region

    ''' <summary>Throws the ValidationErrorOccured event.</summary>
    ''' <param name="ErrorMessage">The message that was given by the user or system when the error occured.</param>
    ''' <remarks>This should be called when a data error occures in a Windows.</remarks>
    Protected Overridable Sub OnValidationErrorOccured(ByVal ErrorMessage As String)
        RaiseEvent ValidationErrorOccured(Me, New ValidationErrorOccuredEventArgs(ErrorMessage))
    End Sub

#Region "ResettingPropertyBindings Event"

    ''' <summary>Throws the ResettingPropertyBinding event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    ''' <remarks>This is fired when the ResetPropertyBinding is called, just before it starts
    ''' refreshing properites.
    ''' </remarks>
    Protected Overridable Function OnResettingPropertyBindings() As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As ResettingSyncEventArgs = New ResettingSyncEventArgs

        RaiseEvent ResettingPropertyBindings(Me, _RuleArgs)

        ' The result is the handler's Handled flag. With no subscribers, RaiseEvent does nothing
        ' and the flag keeps the value the new args start with.
        Return _RuleArgs.Handled
    End Function

#End Region

#Region "SyncingFrom/ToAssignedX Events"

#Region " Protected Event Methods "

#Region " SyncFromAssignedX "

    ''' <summary>Throws the SynFromDimension event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As New DimensionSyncEventArgs(PropertyName, TargetDimension)

        RaiseEvent SyncingFromAssignedDimension(Me, _RuleArgs)

        ' The caller receives Handled, not a separate continue flag, and this holds for every
        ' OnSyncing method below.
        Return _RuleArgs.Handled
    End Function

    ''' <summary>Throws the SynFromQuestion event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As New QuestionSyncEventArgs(PropertyName, TargetQuestion)

        RaiseEvent SyncingFromAssignedQuestion(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

    ''' <summary>Throws the SyncFromAssignedOther event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object) As Boolean
        'Throws the SyncFromAssignedOther event
        Dim _RuleArgs As New OtherSyncEventArgs(PropertyName, TargetObject)

        RaiseEvent SyncingFromAssignedOther(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

#End Region

#Region " SyncToAssignedX "

    ''' <summary>Throws the SyncToDimension event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As New DimensionSyncEventArgs(PropertyName, TargetDimension)

        RaiseEvent SyncingToAssignedDimension(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

    ''' <summary>Throws the SyncToQuestion event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As New QuestionSyncEventArgs(PropertyName, TargetQuestion)

        RaiseEvent SyncingToAssignedQuestion(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

    ''' <summary>Throws the SyncToAssignedOther event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object) As Boolean
        'Throws the PostProperty sync events
        Dim _RuleArgs As New OtherSyncEventArgs(PropertyName, TargetObject)

        RaiseEvent SyncingToAssignedOther(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

#End Region

#End Region

#End Region

#Region "SyncRequired Events"

#Region " Protected Event Methods "

#Region " Throws the SyncRequired Events "

    ''' <summary>Throws the DeterminingSyncingRequiredForDimension event.</summary>
    ''' <returns>If true, then syncing required event was handlded, otherwise returns false.</returns>
    ''' <remarks>Does not require the Object due to the AssignedObject being set automatically.</remarks>
    Protected Overridable Function OnDeterminingSyncingRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension, ByRef SyncRequired As Boolean) As Boolean
        'Throws post property sync check
        Dim _RuleArgs As New DeterminingDimensionSyncRequiredEventArgs(PropertyName, TargetDimension)

        RaiseEvent DeterminingSyncingRequiredForDimension(Me, _RuleArgs)

        ' SyncRequired becomes True only when a handler both asked for the sync and marked the
        ' args handled. With no handler attached it is False.
        SyncRequired = (_RuleArgs.SyncRequired AndAlso _RuleArgs.Handled)

        Return _RuleArgs.Handled
    End Function
    ''' <summary>Throws the DeterminingSyncingRequiredForQuestion event.</summary>
    ''' <returns>If true, then syncing required event was handled, otherwise returns false.</returns>
    ''' <remarks>Does not require the Object due to the AssignedObject being set automatically.</remarks>
    Protected Overridable Function OnDeterminingSyncingRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question, ByRef SyncRequired As Boolean) As Boolean
        'Throws post property sync check
        Dim _RuleArgs As New DeterminingQuestionSyncRequiredEventArgs(PropertyName, TargetQuestion)

        RaiseEvent DeterminingSyncingRequiredForQuestion(Me, _RuleArgs)

        SyncRequired = (_RuleArgs.SyncRequired AndAlso _RuleArgs.Handled)

        Return _RuleArgs.Handled
    End Function

    ''' <summary>Throws the DeterminingSyncingRequiredForOther event.</summary>
    ''' <returns>If true, then syncing required event was handled, otherwise returns false.</returns>
    ''' <remarks>Requires the Object due to the AssignedObject being set automatically.</remarks>
    Protected Overridable Function OnDeterminingSyncingRequiredForOther(ByVal PropertyName As String, ByVal TargetObject As Object, ByRef SyncRequired As Boolean) As Boolean
        'Throws post property sync check
        Dim _RuleArgs As New DeterminingOtherSyncRequiredEventArgs(PropertyName, TargetObject)

        RaiseEvent DeterminingSyncingRequiredForOther(Me, _RuleArgs)

        SyncRequired = (_RuleArgs.SyncRequired AndAlso _RuleArgs.Handled)

        Return _RuleArgs.Handled
    End Function
#End Region

#End Region

#End Region

#Region " Drawing Information "

    ''' <summary>Gets the parameteric parameters using the parentary drawing information class.</summary>
    ''' <remarks>Default behavior will return the RequestDrawingInfo.Parameters.</remarks>
    Protected Overridable Function GetParametricParameters() As ParametricParameterList
        ' Each call raises the drawing-settings request again rather than reusing a cached result.
        Return RequestDrawingInfo.Parameters
    End Function

    ''' <summary>Obtains a copy of the drawing information by firing the RequestDrawingSettings event and aquiring
    ''' the properties set in the event handler.</summary>
    Private Function RequestDrawingInfo() As DrawingInformation
        Dim _Args As RequestDrawingInfoEventArgs = GetDrawingInfoRequestArgs()
        ' The event is raised only when the args carry a unit, which by default is AssignedWindow.
        ' Without one, the DrawingInfo of the unprocessed args is returned.
        If _Args.Unit Is Nothing = False Then
            RaiseEvent RequestDrawingSettings(Me, _Args)
        End If

        ' A history entry is written on every call, whether or not the event was raised.
        If HistoryEnabled Then AddPkLogEntry(CreatePkLogEntry(Nothing, "Ran", "RequestDrawingInfo"))

        Return _Args.DrawingInfo
    End Function

    Protected Overridable Function GetDrawingInfoRequestArgs() As RequestDrawingInfoEventArgs
        Dim _Args As New RequestDrawingInfoEventArgs
        _Args.Unit = AssignedWindow
        Return _Args
    End Function

#Region "DeterminingSyncingRequiredForDrawing Event"

    ''' <summary>Throws the DeterminingSyncingRequiredForDrawing event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnDeterminingSyncingRequiredForDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList, ByRef syncRequired As Boolean) As Boolean
        'Throws the Determine Sync Required Drawing event
        Dim _RuleArgs As New DeterminingDrawingSyncRequiredEventArgs(propertyName, parameters)

        RaiseEvent DeterminingSyncingRequiredForDrawing(Me, _RuleArgs)

        'Only flag as a required sync if the rule args says true as well as the event was handled.
        syncRequired = If((_RuleArgs.SyncRequired AndAlso _RuleArgs.Handled), True, False)

        Return _RuleArgs.Handled
    End Function

#End Region

#Region "SyncingFromAssignedDrawing Event"

    ''' <summary>Throws the SyncFromAssignedDrawing event.</summary>
    ''' <returns>If true, continue with normal sync. Else, skips the sync.</returns>
    Protected Overridable Function OnSyncingFromAssignedDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList) As Boolean
        'Throws the SyncFromAssignedDrawing event
        Dim _RuleArgs As New DrawingSyncEventArgs(propertyName, parameters)

        RaiseEvent SyncingFromAssignedDrawing(Me, _RuleArgs)

        Return _RuleArgs.Handled
    End Function

#End Region

#End Region

#Region "Bounds Generation"

    ''' <summary>Gets the Bounds of this parametric based on the outer bounds of its components.</summary>
    ''' <remarks>Bounds correspond to the PK lorigin system.</remarks>
    Public Function GetBoundingShape() As GeneralShapeParametric
        ' The rectangle is built from this parametric's four size properties, and Recalculate runs
        ' only after all four are set.
        Dim _Parametric As New GeneralShapeParametric()
        _Parametric.Shape = ExtendedShapes.Rectangle

        _Parametric.StartX = StartX
        _Parametric.StartY = StartY
        _Parametric.Width = Width
        _Parametric.Height = Height

        _Parametric.Recalculate()

        Return _Parametric
    End Function

    ''' <summary>
    ''' Unlike GetBoundingShape, the rectangle is generated by a GeneralShapeParametric constructed
    ''' from this instance.
    ''' </summary>
    Public Function GenerateBoundsParametric() As AAdvacnedDrawingParametric
        Dim _Parametric As New GeneralShapeParametric(Me)

        _Parametric.GenerateComponentsFromShape(ExtendedShapes.Rectangle)

        Return _Parametric
    End Function

    ''' <summary>
    ''' The values come from StartX, StartY, Width and Height, not from walking Components. StartX
    ''' 10, Width 100, StartY 20 and Height 50 give arguments 10, 110, 70, 20.
    ''' </summary>
    Public Function GetBounds() As BoundsD
        Dim _Bounds As New BoundsD(Me.StartX, Me.StartX + Me.Width, Me.StartY + Me.Height, Me.StartY)
        Return _Bounds
    End Function
    Public Function GetAllVerticies() As PointD()
        Return GetAllVerticies(False, 0)
    End Function
    ''' <summary>
    ''' Returns each distinct vertex once for a closed outline. The end of the last component is
    ''' skipped because it is taken to equal the first start. For example, a four-line rectangle
    ''' yields four points.
    ''' </summary>
    Public Function GetAllVerticies(ByVal SegmentizeRadiusComponents As Boolean, ByVal SegmentizeCount As Integer) As PointD()
        Dim _AllVerticies As New List(Of PointD)
        Dim _Components = Me.Components
        Dim _ValidatedAtach As Boolean = True
        'prvents adding a vertex for components which are drawn on top of each other (i.e. at center of circles/bulges)
        If SegmentizeRadiusComponents = False Then
            ' A single component whose start and end coincide within 0.001, such as a full circle,
            ' yields an empty array when not segmentizing. This avoids a vertex at the shared
            ' point.
            If _Components.Count = 1 Then
                Dim _SPt = _Components(0).StartPoint
                If Math.Abs(_SPt.X - _Components(0).EndPoint.X) < 0.001 And Math.Abs(_Components(0).StartPoint.Y - _Components(0).EndPoint.Y) < 0.001 Then
                    _ValidatedAtach = False
                End If
            End If
        End If
        If _ValidatedAtach Then
            For Index = 0 To _Components.Count - 1
                If Index = 0 Then _AllVerticies.Add(_Components(Index).StartPoint)
                If _Components(Index).ComponentType = ComponentTypes.Radius Then
                    Dim _SegmentizedArray As LineComponent() = CType(_Components(Index), RadiusComponent).ConvertToPolyLine(SegmentizeCount)
                    ' Only the interior joints of the polyline are added; its last end point is
                    ' the arc's own end point, which is added below.
                    For iIndex = 0 To _SegmentizedArray.Length - 1
                        If iIndex < _SegmentizedArray.Length - 1 Then
                            _AllVerticies.Add(_SegmentizedArray(iIndex).EndPoint)
                        End If
                    Next
                End If
                ' The first component contributes both its start and its end. Later components
                ' contribute only their end, and the last contributes nothing. A single open
                ' component therefore gives its two endpoints.
                If Index = 0 Then
                    _AllVerticies.Add(_Components(Index).EndPoint)
                ElseIf Index < _Components.Count - 1 Then '< instead of <= because for Index = 0, the End Point for the 1st component will equal the Start Point for the next component in the list (a loop), therefore skip on the last component (which corresponds to the first point)
                    _AllVerticies.Add(_Components(Index).EndPoint)
                End If
            Next
        End If
        Return _AllVerticies.ToArray
    End Function

#End Region

#Region "Get All Vertex Component Parings"
    ''' <summary>
    ''' Each key is the first point seen within 0.001 on both axes. A component is added to every
    ''' key its start or end matches. A component whose start and end coincide is listed twice under
    ''' the same key.
    ''' </summary>
    Public Function GetAllVertexComponentParings() As Dictionary(Of PointD, List(Of IComponent))
        Dim _AllPairings As New Dictionary(Of PointD, List(Of IComponent))
        Dim _IsFound As Boolean
        For Each _Comp As IComponent In Components
            _IsFound = False
            'Compare start points
            For Each _KeyValuePair As KeyValuePair(Of PointD, List(Of IComponent)) In _AllPairings
                If (Math.Abs(_Comp.StartPoint.X - _KeyValuePair.Key.X) < 0.001) And
                    (Math.Abs(_Comp.StartPoint.Y - _KeyValuePair.Key.Y) < 0.001) Then
                    'Found a match, so add the comp to its paired list
                    _IsFound = True
                    _KeyValuePair.Value.Add(_Comp)
                End If
            Next
            'If a mate for the start point is not found, then add a new vertex comp parornt for this point
            If _IsFound = False Then _AllPairings.Add(_Comp.StartPoint, (New List(Of IComponent)(New IComponent() {_Comp})))

            'Compare end points
            _IsFound = False
            For Each _KeyValuePair As KeyValuePair(Of PointD, List(Of IComponent)) In _AllPairings
                If (Math.Abs(_Comp.EndPoint.X - _KeyValuePair.Key.X) < 0.001) And
                    (Math.Abs(_Comp.EndPoint.Y - _KeyValuePair.Key.Y) < 0.001) Then
                    'Found a match, so add the comp to its paired list
                    _IsFound = True
                    _KeyValuePair.Value.Add(_Comp)
                End If
            Next
            'If a mate for the end point is not found, then add a new vertex comp parornt for this point
            If _IsFound = False Then _AllPairings.Add(_Comp.EndPoint, (New List(Of IComponent)(New IComponent() {_Comp})))
        Next

        Return _AllPairings
    End Function

#End Region

#Region "Get All Points/Intersection Points"
    ''' <summary>
    ''' Duplicates are kept here, so a vertex shared by two components appears once per component
    ''' that reports it.
    ''' </summary>
    Public Function GetAllPoints() As List(Of PointD)
        Dim _AllPoints As New List(Of PointD)
        For Each _Comp As IComponent In Components
            _AllPoints.AddRange(_Comp.GetAllPoints)
        Next
        Return _AllPoints
    End Function
    ''' <summary>
    ''' Points from every component pair are merged. _NotFound is set when an already collected
    ''' point lies within 0.001 on both axes, and such points are skipped. This keeps points shared
    ''' by adjacent components from appearing twice.
    ''' </summary>
    Public Function GetIntersectionPoints(ByVal CompareParametric As AAdvacnedDrawingParametric) As List(Of PointD)
        Dim _AllIntPoints As New List(Of PointD)
        For Each _Comp In Me.Components
            For Each _CompCheck In CompareParametric.Components
                For Each _IntPt In _Comp.GetIntersectionPoints(_CompCheck)
                    Dim _NotFound As Boolean = False
                    For Each _ExsitngIntpt In _AllIntPoints
                        If Math.Abs(_IntPt.X - _ExsitngIntpt.X) < 0.001 And Math.Abs(_IntPt.Y - _ExsitngIntpt.Y) < 0.001 Then
                            _NotFound = True
                            Exit For
                        End If
                    Next
                    If _NotFound = False Then _AllIntPoints.Add(_IntPt)
                Next
            Next
        Next
        Return _AllIntPoints
    End Function
#End Region

#Region "Sort Components Clockwise"

    ''' <summary>
    ''' Reorders Components into one chain that starts at the left-most vertex. Ties on X within
    ''' 0.001 go to the smaller Y. Components is only rewritten when the chain reaches every
    ''' component. Reversing the first component, done further down, can still change Components
    ''' even when the chain is incomplete.
    ''' </summary>
    Public Sub SortComponentsClockwise()
        If Me.Components.Count > 1 Then
            Dim _SortedCompList As New List(Of IComponent)
            ' Single.MaxValue is a sentinel, so the first start point examined always replaces it
            ' through the X < branch.
            Dim _FirstListStartVertex As New PointD(Single.MaxValue, Single.MaxValue)
            Dim _PrimaryCompList As New List(Of IComponent)
            Dim _BottomRightComp As IComponent = Nothing
            Dim _FirstComp As IComponent = Nothing
            Dim _IsBoundsMet As Boolean = False

            For Each _Comp In Components
                ' A start or end point within 0.001 of the current vertex on both axes joins the
                ' candidate list. A strictly smaller X, or an equal X with a smaller Y, replaces
                ' the vertex and restarts the list. A component whose start and end both sit on
                ' the vertex is added twice.
                If Math.Abs(_Comp.StartPoint.X - _FirstListStartVertex.X) < 0.001 Then
                    If Math.Abs(_Comp.StartPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                        _PrimaryCompList.Add(_Comp)
                    ElseIf _Comp.StartPoint.Y < _FirstListStartVertex.Y Then
                        _FirstListStartVertex = _Comp.StartPoint
                        _PrimaryCompList.Clear()
                        _PrimaryCompList.Add(_Comp)
                    End If
                ElseIf _Comp.StartPoint.X < _FirstListStartVertex.X Then
                    _FirstListStartVertex = _Comp.StartPoint
                    _PrimaryCompList.Clear()
                    _PrimaryCompList.Add(_Comp)
                End If
                If Math.Abs(_Comp.EndPoint.X - _FirstListStartVertex.X) < 0.001 Then
                    If Math.Abs(_Comp.EndPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                        _PrimaryCompList.Add(_Comp)
                    ElseIf _Comp.EndPoint.Y < _FirstListStartVertex.Y Then
                        _FirstListStartVertex = _Comp.EndPoint
                        _PrimaryCompList.Clear()
                        _PrimaryCompList.Add(_Comp)
                    End If
                ElseIf _Comp.EndPoint.X < _FirstListStartVertex.X Then
                    _FirstListStartVertex = _Comp.EndPoint
                    _PrimaryCompList.Clear()
                    _PrimaryCompList.Add(_Comp)
                End If
            Next

            'Check for radial derived bounds extending past verticies
            For Each _Comp In Components
                If _Comp.ComponentType = ComponentTypes.Radius Then
                    Dim _RadiusBounds = CType(_Comp, RadiusComponent).GetBounds
                    If _RadiusBounds <> BoundsD.Empty Then
                        ' An arc can bulge further left than any endpoint. In that case its
                        ' left-most bound at the centre's Y becomes the vertex, and that arc
                        ' becomes the only candidate.
                        If _RadiusBounds.Left < _FirstListStartVertex.X - 0.001 Then
                            _IsBoundsMet = True
                            _FirstListStartVertex = New PointD(_RadiusBounds.Left, CType(_Comp, RadiusComponent).CenterPoint.Y)
                            _PrimaryCompList.Clear()
                            _PrimaryCompList.Add(_Comp)
                        End If
                    End If
                End If
            Next
            ' The bulge point is not an endpoint, so the vertex moves back to whichever end of
            ' that arc has the smaller Y. The endpoint comparisons below can then match it.
            If _IsBoundsMet = True AndAlso _PrimaryCompList.Count > 0 Then
                If _PrimaryCompList(0).StartPoint.Y < _PrimaryCompList(0).EndPoint.Y Then
                    _FirstListStartVertex = _PrimaryCompList(0).StartPoint
                Else
                    _FirstListStartVertex = _PrimaryCompList(0).EndPoint
                End If
            End If

            'Reduce # of comp choices to no more than two
            If _PrimaryCompList.Count = 2 Then
                'Get the top comp
                'Sort those remaing 2 based on most clockwise?
                Dim _FirstComp1 As New VectorComponent
                Dim _FirstComp2 As New VectorComponent
                Dim _CompangleA As Double = 0
                Dim _CompangleB As Double = 0
                Dim _offset As Double = 0
                Select Case _PrimaryCompList(0).ComponentType
                    Case ComponentTypes.Line
                        If Math.Abs(_PrimaryCompList(0).StartPoint.X - _FirstListStartVertex.X) < 0.001 And Math.Abs(_PrimaryCompList(0).StartPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                            _FirstComp1.GenerateFromStartPointEndPoint(_PrimaryCompList(0).StartPoint, _PrimaryCompList(0).EndPoint)
                        Else
                            _FirstComp1.GenerateFromStartPointEndPoint(_PrimaryCompList(0).EndPoint, _PrimaryCompList(0).StartPoint)
                        End If
                    Case ComponentTypes.Radius
                        If Math.Abs(_PrimaryCompList(0).StartPoint.X - _FirstListStartVertex.X) < 0.001 And Math.Abs(_PrimaryCompList(0).StartPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                            ' An arc's outgoing direction is its tangent at the vertex, which is
                            ' the radius angle plus or minus pi/2. The sign follows whether the
                            ' angle grows or shrinks while leaving the vertex. The magnitude is
                            ' only the radius and does not affect Direction.
                            If CType(_PrimaryCompList(0), RadiusComponent).StartAngle - CType(_PrimaryCompList(0), RadiusComponent).EndAngle < 0 Then
                                _offset = Math.PI / 2
                            Else
                                _offset = -Math.PI / 2
                            End If
                            _FirstComp1.GenerateFromMagnitudeAndDirection(CType(_PrimaryCompList(0), RadiusComponent).Radius,
                                                                          CType(_PrimaryCompList(0), RadiusComponent).StartAngle + _offset)
                        Else
                            If CType(_PrimaryCompList(0), RadiusComponent).EndAngle - CType(_PrimaryCompList(0), RadiusComponent).StartAngle < 0 Then
                                _offset = Math.PI / 2
                            Else
                                _offset = -Math.PI / 2
                            End If
                            _FirstComp1.GenerateFromMagnitudeAndDirection(CType(_PrimaryCompList(0), RadiusComponent).Radius,
                                                                          CType(_PrimaryCompList(0), RadiusComponent).EndAngle + _offset)
                        End If
                End Select
                Select Case _PrimaryCompList(1).ComponentType
                    Case ComponentTypes.Line
                        If Math.Abs(_PrimaryCompList(1).StartPoint.X - _FirstListStartVertex.X) < 0.001 And Math.Abs(_PrimaryCompList(1).StartPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                            _FirstComp2.GenerateFromStartPointEndPoint(_PrimaryCompList(1).StartPoint, _PrimaryCompList(1).EndPoint)
                        Else
                            _FirstComp2.GenerateFromStartPointEndPoint(_PrimaryCompList(1).EndPoint, _PrimaryCompList(1).StartPoint)
                        End If
                    Case ComponentTypes.Radius
                        If Math.Abs(_PrimaryCompList(1).StartPoint.X - _FirstListStartVertex.X) < 0.001 And Math.Abs(_PrimaryCompList(1).StartPoint.Y - _FirstListStartVertex.Y) < 0.001 Then
                            If CType(_PrimaryCompList(1), RadiusComponent).StartAngle - CType(_PrimaryCompList(1), RadiusComponent).EndAngle < 0 Then
                                _offset = Math.PI / 2
                            Else
                                _offset = -Math.PI / 2
                            End If
                            _FirstComp2.GenerateFromMagnitudeAndDirection(CType(_PrimaryCompList(1), RadiusComponent).Radius,
                                                                          CType(_PrimaryCompList(1), RadiusComponent).StartAngle + _offset)
                        Else
                            If CType(_PrimaryCompList(1), RadiusComponent).EndAngle - CType(_PrimaryCompList(1), RadiusComponent).StartAngle < 0 Then
                                _offset = Math.PI / 2
                            Else
                                _offset = -Math.PI / 2
                            End If
                            _FirstComp2.GenerateFromMagnitudeAndDirection(CType(_PrimaryCompList(1), RadiusComponent).Radius,
                                                                          CType(_PrimaryCompList(1), RadiusComponent).EndAngle + _offset)
                        End If
                End Select
                _CompangleA = _FirstComp1.Direction
                _CompangleB = _FirstComp2.Direction
                ' Directions above pi are shifted down by 2*pi, so both angles compare on one
                ' scale. For example, 3*pi/2 becomes -pi/2 and then loses to an angle of 0.
                If _CompangleA > Math.PI Then _CompangleA -= (2 * Math.PI)
                If _CompangleB > Math.PI Then _CompangleB -= (2 * Math.PI)
                ' The candidate with the larger normalised angle is chosen. On equal angles the
                ' first candidate is kept.
                If _CompangleB > _CompangleA Then
                    _FirstComp = _PrimaryCompList(1)
                Else
                    _FirstComp = _PrimaryCompList(0)
                End If
            ElseIf _PrimaryCompList.Count = 1 Then
                _FirstComp = _PrimaryCompList(0)
            End If
            'Fix first comp valine painting so that the comp is listed in clockwise painting
            If Not IsNothing(_FirstComp) Then
                Select Case _FirstComp.ComponentType
                    Case ComponentTypes.Line
                        Dim _Vector = CType(_FirstComp, LineComponent).GetVector
                        Dim _reverseVector As New VectorComponent
                        Dim _lineDirection = _Vector.Direction
                        Dim _reverseDirection As Double
                        ' The vector is built from the vertex outward. If the line's own direction
                        ' differs from it by 0.001 or more, the line runs toward the vertex and is
                        ' replaced by its reverse.
                        If Math.Abs(_FirstListStartVertex.X - _FirstComp.StartPoint.X) < 0.001 And Math.Abs(_FirstListStartVertex.Y - _FirstComp.StartPoint.Y) < 0.001 Then
                            _reverseVector.GenerateFromStartPointEndPoint(_FirstListStartVertex, _FirstComp.EndPoint)
                        ElseIf Math.Abs(_FirstListStartVertex.X - _FirstComp.EndPoint.X) < 0.001 And Math.Abs(_FirstListStartVertex.Y - _FirstComp.EndPoint.Y) < 0.001 Then
                            _reverseVector.GenerateFromStartPointEndPoint(_FirstListStartVertex, _FirstComp.StartPoint)

                        End If
                        _reverseDirection = _reverseVector.Direction
                        If Not (Math.Abs(_lineDirection - _reverseDirection) < 0.001) Then
                            ' GenerateReverseLine gives a different component, so it is written
                            ' back into the slot of the one it replaces. That keeps Components
                            ' holding the same number of items as the sorted list is built.
                            Dim _Indexer = Me.Components.IndexOf(_FirstComp)
                            _FirstComp = CType(_FirstComp, LineComponent).GenerateReverseLine
                            If _Indexer >= 0 Then Me.Components(_Indexer) = _FirstComp
                        End If

                    Case ComponentTypes.Radius
                        Dim _Radius = CType(_FirstComp, RadiusComponent)
                        Dim _RequestInvert As Boolean = False
                        'Capture 1st type of invert check (if start point is the same as the start vert and the swing angle <> arc length
                        If Math.Abs(_FirstListStartVertex.X - _FirstComp.StartPoint.X) < 0.001 And Math.Abs(_FirstListStartVertex.Y - _FirstComp.StartPoint.Y) < 0.001 Then
                            ' When starting at the vertex, the sweep must equal EndAngle -
                            ' StartAngle, and when ending there, StartAngle - EndAngle. A mismatch
                            ' beyond 0.0001 means the arc has to be inverted.
                            If Not (Math.Abs(_Radius.SweepAngle - (_Radius.EndAngle - _Radius.StartAngle)) < 0.0001) Then
                                _RequestInvert = True
                            End If
                        End If
                        'Capture 2nd type of invert check (if end point is the same as the start vert and the swing angle <> arc length
                        If Math.Abs(_FirstListStartVertex.X - _FirstComp.EndPoint.X) < 0.001 And Math.Abs(_FirstListStartVertex.Y - _FirstComp.EndPoint.Y) < 0.001 Then
                            If Not (Math.Abs(_Radius.SweepAngle - (_Radius.StartAngle - _Radius.EndAngle)) < 0.0001) Then
                                _RequestInvert = True
                            End If
                        End If
                        'See if an invert needs to happen
                        If _RequestInvert = True Then
                            Dim _Indexer = Me.Components.IndexOf(_FirstComp)
                            _FirstComp = CType(_FirstComp, RadiusComponent).GenerateReverseLine
                            If _Indexer >= 0 Then Me.Components(_Indexer) = _FirstComp
                        End If
                End Select

                'Add the comp to the list of sorted comps based on _FirstListVertex and the _FirstComp
                _SortedCompList.Add(_FirstComp)
                'Use the vertexs in _FirstComp to loop through the entire list, 
                'finding comps which match up and adding them to the new list


                For index = 1 To Components.Count - 1
                    Dim _paired = GetPairedComponent(_SortedCompList(_SortedCompList.Count - 1))
                    If Not IsNothing(_paired) And Not _SortedCompList.Contains(_paired) Then _SortedCompList.Add(_paired)
                Next


                ' A shorter list means the chain broke, for example on an open or branching
                ' outline. Components is then left in its existing order.
                If _SortedCompList.Count = Components.Count Then
                    ' Clear and the re-adds run with AutoGenerateComponenets off. The flag is
                    ' switched back on only if it was on before.
                    Dim _bAutoGen = False
                    If AutoGenerateComponenets Then
                        AutoGenerateComponenets = False
                        _bAutoGen = True
                    End If
                    'Then we know we have a complete list
                    Components.Clear()
                    For Each _Comp In _SortedCompList
                        Components.Add(_Comp)
                    Next
                    If _bAutoGen Then
                        AutoGenerateComponenets = True
                    End If
                End If

            End If
        ElseIf Me.Components.Count > 0 Then
            ' A lone arc has no neighbour to chain with. If its SweepAngle is positive it is
            ' replaced by its reverse, and a lone line is left as it is.
            If Me.Components(0).ComponentType = ComponentTypes.Radius Then
                If CType(Me.Components(0), RadiusComponent).SweepAngle > 0 Then Me.Components(0) = CType(Me.Components(0), RadiusComponent).GenerateReverseLine
            End If
        End If

    End Sub
#End Region

End Class
