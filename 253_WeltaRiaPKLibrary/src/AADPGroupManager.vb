''' <summary>
''' Groups a set of member drawing parametrics into one shape. The shape is either the outline
''' traced from the members' line and radius components or, when ManageSizing is on, the geometry of
''' a generated AADPGridManager that is copied back into the group. AddADP, RemoveADP and loading
''' RawADPs set a dirty flag, and the next EUEFManagerRecalculate rebuilds the outline, creates or
''' discards the grid manager and then clears the flag. Matchings link a key ADP to targets it is
''' made to match: keys are rematched after each recalculation, and a change coming up from a child
''' is pushed out to the ADPs listed under it. Lock states and matchings are entered only for ADPs
''' already in RawADPs, and on loading they are resolved by ID against RawADPs.
''' </summary>
Public MustInherit Class AADPGroupManager
    Inherits AEUEFParametric
#Region "Events"
#Region "ManageSizingChanged Event"

    ''' <summary>
    ''' Raised from OnManageSizingChanged whenever ManageSizing actually changes value, including
    ''' when EUEFManagerRecalculate forces it off.
    ''' </summary>
    Public Event ManageSizingChanged As EventHandler

#End Region
#Region "SizingMethodChanged"
    ''' <summary>
    ''' Raised from OnSizingMethodChanged after any sizing manager has been passed through
    ''' ApplySizingMethodToSizingManager.
    ''' </summary>
    Public Event SizingMethodChanged As EventHandler
#End Region
#End Region
    Public Sub New()
        MyBase.New()
    End Sub
#Region "Properties"

#Region "ManageSizing"
    ''' <summary>
    ''' Off by default, so a new group traces the outline of its members instead of building a grid
    ''' manager.
    ''' </summary>
    Private bManageSizing As Boolean = False
    Public Property ManageSizing() As Boolean
        Get
            Return bManageSizing
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change raises ManageSizingChanged and PropertyChanged; assigning the
            ' current value does nothing.
            If bManageSizing <> value Then
                bManageSizing = value
                OnManageSizingChanged()
                OnPropertyChanged("ManageSizing")
            End If
        End Set
    End Property
#End Region
#Region "SizingManager"
    ''' <summary>
    ''' Created in EUEFManagerRecalculate from RawADPs and released by ResetSizingManager; it stays
    ''' Nothing while ManageSizing is off or when generation returns Nothing.
    ''' </summary>
    Private oSizingManager As AADPGridManager = Nothing
    Public Property SizingManager() As AADPGridManager
        Get
            Return oSizingManager
        End Get
        Protected Set(ByVal value As AADPGridManager)
            ' The setter is protected, so only the group and derived classes install or clear the
            ' grid manager; the identity check avoids a PropertyChanged for the same instance.
            If oSizingManager IsNot value Then
                oSizingManager = value
                OnPropertyChanged("SizingManager")
            End If
        End Set
    End Property
#End Region
#Region "RawADPs/ADPs"
    ''' <summary>
    ''' Member list in insertion order; AddADP keeps it free of duplicates, and ADPs, serialization
    ''' and outline building all read it in this order.
    ''' </summary>
    Private oRawADPs As New List(Of AAdvacnedDrawingParametric)
    Protected ReadOnly Property RawADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            Return oRawADPs
        End Get
    End Property
#Region "ADPLockedStates RO(D[AADP,Boolean])"
    ''' <summary>
    ''' Lock flag given to each member in AddADP, handed to AADPGridManager.GenerateFromRawADPs when
    ''' the grid manager is built, and dropped with the member in RemoveADP.
    ''' </summary>
    Private oADPLockedStates As New Dictionary(Of AAdvacnedDrawingParametric, Boolean)
    Protected ReadOnly Property ADPLockedStates() As Dictionary(Of AAdvacnedDrawingParametric, Boolean)
        Get
            Return oADPLockedStates
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Returns a new array on each call, so callers can't add or remove members through it.
    ''' </summary>
    Public ReadOnly Property ADPs() As AAdvacnedDrawingParametric()
        Get
            Return oRawADPs.ToArray
        End Get
    End Property
#Region "ADPMatchings RO(D[AADP,List of AADP])"
    ''' <summary>
    ''' Maps a key ADP to the ADPs it is matched to; during recalculation the key is made to match
    ''' each listed ADP, and a FromChild change on the key is pushed to the listed ADPs in reverse.
    ''' </summary>
    Private oADPMatchings As New Dictionary(Of AAdvacnedDrawingParametric, List(Of AAdvacnedDrawingParametric))
    Protected ReadOnly Property ADPMatchings As Dictionary(Of AAdvacnedDrawingParametric, List(Of AAdvacnedDrawingParametric))
        Get
            Return oADPMatchings
        End Get
    End Property
#End Region
#End Region
#Region "SizingMethod"
    Private oSizingMethod As ADPGroupSizingMethods = ADPGroupSizingMethods.KeepSize
    Public Property SizingMethod() As ADPGroupSizingMethods
        Get
            Return oSizingMethod
        End Get
        Set(ByVal value As ADPGroupSizingMethods)
            ' On a real change OnSizingMethodChanged runs before PropertyChanged, so any sizing
            ' manager is updated before listeners hear of it.
            If oSizingMethod <> value Then
                oSizingMethod = value
                OnSizingMethodChanged()
                OnPropertyChanged("SizingMethod")
            End If
        End Set
    End Property
#End Region
#Region "AssignedADPsChanged"
    ''' <summary>
    ''' Dirty flag set when membership changes or RawADPs are loaded; EUEFManagerRecalculate reads
    ''' it to rebuild the group and resets it to False at its end.
    ''' </summary>
    Private bAssignedADPsChanged As Boolean = False
    Protected Property AssignedADPsChanged() As Boolean
        Get
            Return bAssignedADPsChanged
        End Get
        Set(ByVal value As Boolean)
            If bAssignedADPsChanged <> value Then
                bAssignedADPsChanged = value
                OnPropertyChanged("AssignedADPsChanged")
            End If
        End Set
    End Property
#End Region
#End Region
#Region "Methods"
    ''' <summary>
    ''' Returns False and changes nothing when the ADP is already a member. Otherwise the group
    ''' becomes its parent, its lock flag is stored, and the dirty flag makes the next recalculation
    ''' rebuild the outline and the grid manager.
    ''' </summary>
    Public Function AddADP(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal Locked As Boolean) As Boolean
        If Not Me.RawADPs.Contains(SourceADP) Then
            Me.RawADPs.Add(SourceADP)
            SourceADP.ParentADP = Me
            Me.ADPLockedStates.Add(SourceADP, Locked)
            Me.AssignedADPsChanged = True
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Undoes AddADP and also removes the ADP both as a matching key and from every target list, so
    ''' no matching refers to a non-member. Returns False when the ADP isn't a member.
    ''' </summary>
    Public Function RemoveADP(ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean
        If Me.RawADPs.Contains(SourceADP) Then
            Me.RawADPs.Remove(SourceADP)
            SourceADP.ParentADP = Nothing
            Me.ADPLockedStates.Remove(SourceADP)
            If Me.ADPMatchings.ContainsKey(SourceADP) Then Me.ADPMatchings.Remove(SourceADP)
            ' Only the lists held as values are edited, not the dictionary itself, so enumerating
            ' ADPMatchings here stays valid.
            For Each ADPMatching As KeyValuePair(Of AAdvacnedDrawingParametric, List(Of AAdvacnedDrawingParametric)) In Me.ADPMatchings
                If ADPMatching.Value.Contains(SourceADP) Then ADPMatching.Value.Remove(SourceADP)
            Next
            Me.AssignedADPsChanged = True
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' ADPMatching is considered to be modified by MatchToADP
    ''' </summary>
    Public Function AddADPMatching(ByVal MatchingADP As AAdvacnedDrawingParametric, ByVal MatchToADP As AAdvacnedDrawingParametric) As Boolean
        ' Both ADPs must already be members; otherwise nothing is stored and False is returned.
        ' The target list has no duplicate check, so adding one pair twice stores it twice, and
        ' RemoveADPMatching takes out one copy per call.
        If Me.RawADPs.Contains(MatchingADP) And Me.RawADPs.Contains(MatchToADP) Then
            ' Creates the target list on first use of this key.
            If Not Me.ADPMatchings.ContainsKey(MatchingADP) Then Me.ADPMatchings.Add(MatchingADP, New List(Of AAdvacnedDrawingParametric))
            If Me.ADPMatchings.ContainsKey(MatchingADP) Then
                Me.ADPMatchings(MatchingADP).Add(MatchToADP)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns False when the key is unknown or the target isn't in its list; a list emptied here
    ''' stays in the dictionary.
    ''' </summary>
    Public Function RemoveADPMatching(ByVal MatchingADP As AAdvacnedDrawingParametric, ByVal MatchToADP As AAdvacnedDrawingParametric) As Boolean
        If Me.ADPMatchings.ContainsKey(MatchingADP) AndAlso Me.ADPMatchings(MatchingADP).Contains(MatchToADP) Then
            Me.ADPMatchings(MatchingADP).Remove(MatchToADP)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty array, for an ADP with no matching entry; otherwise a new
    ''' array built from its target list.
    ''' </summary>
    Public Function GetADPMatchings(ByVal MatchingADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric()
        If Me.ADPMatchings.ContainsKey(MatchingADP) Then
            Return Me.ADPMatchings(MatchingADP).ToArray()
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Detaches and disposes any grid manager, first removing the handler added when it was built
    ''' so the disposed manager no longer forwards validation errors to the group.
    ''' </summary>
    Public Sub ResetSizingManager()
        If Me.SizingManager IsNot Nothing Then
            RemoveHandler Me.SizingManager.ValidationErrorOccured, AddressOf Me.SizingManagerValidationErrorOccured
            Me.SizingManager.Dispose()
            Me.SizingManager = Nothing
        End If
        ' Every member is set back to this group as its parent, whatever parent it held while the
        ' grid manager existed.
        For Each RawADP As AAdvacnedDrawingParametric In Me.RawADPs
            RawADP.ParentADP = Me
        Next
    End Sub
    ''' <summary>
    ''' Walks matchings backwards from SourceADP: each ADP listed under SourceADP is made to match
    ''' it, and when MatchToADP returns True that ADP is recalculated from the group and the walk
    ''' continues with it as the new source. Example: with A listing [B] and B listing [C], a change
    ''' on A rematches B to A, then C to B.
    ''' </summary>
    Private Sub ApplyReverseMatchings(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections, ByVal SourceADP As AAdvacnedDrawingParametric)
        If Me.ADPMatchings.ContainsKey(SourceADP) Then
            For Each MatchedADP As AAdvacnedDrawingParametric In Me.ADPMatchings(SourceADP)
                Dim bDone As Boolean = False
                If MatchedADP.MatchToADP(SourceADP) Then bDone = True
                If bDone Then
                    ' The group is passed as the last source and FromParent as the direction, both
                    ' for this recalculation and for the next level of the walk.
                    MatchedADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    ApplyReverseMatchings(RecalculationSource, Me, RecalculationDirections.FromParent, MatchedADP)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs the overload below with the group's own sizing manager as the argument.
    ''' </summary>
    Private Function ApplySizingMethodToSizingManager() As Boolean
        Return ApplySizingMethodToSizingManager(Me.SizingManager)
    End Function
    ''' <summary>
    ''' Copies the row and column sizing methods of the group's sizing manager onto
    ''' SourceGridManager where they differ, and returns True if either differed.
    ''' </summary>
    Private Function ApplySizingMethodToSizingManager(ByVal SourceGridManager As AADPGridManager) As Boolean
        Dim bChanged As Boolean = False
        If Me.SizingManager.RowSizingMethod <> SourceGridManager.RowSizingMethod Then
            Select Case Me.SizingManager.RowSizingMethod
                Case ADPGridSizingMethods.KeepSize
                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                Case ADPGridSizingMethods.GrowSize
                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
            End Select
            bChanged = True
        End If
        If Me.SizingManager.ColumnSizingMethod <> SourceGridManager.ColumnSizingMethod Then
            Select Case Me.SizingManager.ColumnSizingMethod
                Case ADPGridSizingMethods.KeepSize
                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                Case ADPGridSizingMethods.GrowSize
                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
            End Select
            bChanged = True
        End If
        'Now loop through all cell ADPs that are grid managers and recursively tell them to set their sizing manager sizing methods to match
        If Not Me.RawADPs.Contains(SourceGridManager) Then
            For RowIndex As Integer = 0 To SourceGridManager.RowCount - 1
                For ColumnIndex As Integer = 0 To SourceGridManager.ColumnCount - 1
                    Dim CellADP As AAdvacnedDrawingParametric = SourceGridManager.GetCellADP(RowIndex, ColumnIndex)
                    ' AndAlso keeps the recursive call, and the Recalculate after it, from running
                    ' on empty cells or on cells of other manager types.
                    If CellADP IsNot Nothing AndAlso CellADP.ADPManagerType = ADPManagerTypes.GridManager AndAlso ApplySizingMethodToSizingManager(CellADP) Then
                        CellADP.Recalculate(Me, CellADP.ParentADP, RecalculationDirections.FromParent)
                    End If
                Next
            Next
        End If
        Return bChanged
    End Function
#End Region
    ''' <summary>
    ''' Reported as GroupManager, in contrast to the GridManager type that
    ''' ApplySizingMethodToSizingManager looks for in grid cells.
    ''' </summary>
    Public Overrides ReadOnly Property ADPManagerType() As ADPManagerTypes
        Get
            Return ADPManagerTypes.GroupManager
        End Get
    End Property
    Protected Overridable Sub OnManageSizingChanged()
        RaiseEvent ManageSizingChanged(Me, New EventArgs)
    End Sub
    Protected Overridable Sub OnSizingMethodChanged()
        ' Skipped while no grid manager exists; the event is raised either way.
        If Me.SizingManager IsNot Nothing Then Me.ApplySizingMethodToSizingManager()
        RaiseEvent SizingMethodChanged(Me, New EventArgs())
    End Sub
    ''' <summary>
    ''' Rebuilds the group's geometry in fixed stages: take geometry from below on FromChild, run
    ''' the base recalculation, rebuild after membership changes, choose between grid-managed and
    ''' outline geometry, clear the dirty flag, then apply matchings. The outline routine recurs in
    ''' several stages: Line and Radius components of every member are gathered into a
    ''' GeneralShapeParametric, other component types are ignored, and the ADP from
    ''' GetOuterComponentsADP replaces the group's geometry only when it has at least one component,
    ''' so an empty result keeps the previous shape.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'Get the graphic definition from the assigned ADPs
        If RecalculationDirection = RecalculationDirections.FromChild Then
            ' On a change from a child, the grid manager's current geometry is copied before the
            ' base recalculation runs.
            If Me.SizingManager IsNot Nothing Then
                Me.SimpleCopyFromExisting(Me.SizingManager)
            Else
                'In the event that there is no grid manager to view, we need to calculate the outer geometry
                Dim OuterGenShape As New GeneralShapeParametric
                For Each ADP As AAdvacnedDrawingParametric In Me.ADPs()
                    For Each Component As IComponent In ADP.Components
                        Select Case Component.ComponentType
                            Case ComponentTypes.Line
                                OuterGenShape.Components.Add(New LineComponent(CType(Component, LineComponent)))
                            Case ComponentTypes.Radius
                                OuterGenShape.Components.Add(New RadiusComponent(CType(Component, RadiusComponent)))
                        End Select
                    Next
                Next
                Dim OuterADP As AAdvacnedDrawingParametric = OuterGenShape.GetOuterComponentsADP()
                If OuterADP.Components.Count > 0 Then
                    Me.SimpleCopyFromExisting(OuterADP)
                End If
            End If
        End If
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' After a membership change the old grid manager is discarded and the outline rebuilt; a
        ' new manager is generated further down if ManageSizing is on.
        If Me.AssignedADPsChanged Then
            'Rebuild the geometry of this ADPGroupManager object based on the assigned ADPs
            Me.ResetSizingManager()
            'In the event that there is no grid manager to view, we need to calculate the outer geometry
            Dim OuterGenShape As New GeneralShapeParametric
            For Each ADP As AAdvacnedDrawingParametric In Me.ADPs()
                For Each Component As IComponent In ADP.Components
                    Select Case Component.ComponentType
                        Case ComponentTypes.Line
                            OuterGenShape.Components.Add(New LineComponent(CType(Component, LineComponent)))
                        Case ComponentTypes.Radius
                            OuterGenShape.Components.Add(New RadiusComponent(CType(Component, RadiusComponent)))
                    End Select
                Next
            Next
            Dim OuterADP As AAdvacnedDrawingParametric = OuterGenShape.GetOuterComponentsADP()
            If OuterADP.Components.Count > 0 Then
                Me.SimpleCopyFromExisting(OuterADP)
            End If
        End If
        ' A group whose geometry resolved to no shape can't carry a grid manager, so sizing is
        ' switched off here, which also raises ManageSizingChanged.
        If Me.Shape = ExtendedShapes.NotSpecified Then
            'If the line set to the group has no components, then force ManageSizing off to avoid errors
            Me.ResetSizingManager()
            Me.ManageSizing = False
        End If
        If Me.ManageSizing Then
            If Me.SizingManager IsNot Nothing Then
                ' Geometry flows from the manager on FromChild; in any other direction the group's
                ' geometry is pushed into the manager, recalculated there and read back, so both
                ' end with the same shape.
                Select Case RecalculationDirection
                    Case RecalculationDirections.FromChild
                        Me.SimpleCopyFromExisting(Me.SizingManager)
                    Case Else
                        Me.SizingManager.SimpleCopyFromExisting(Me)
                        Me.SizingManager.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                        Me.SimpleCopyFromExisting(Me.SizingManager)
                End Select
            ElseIf Me.Components.Count > 0 AndAlso Me.RawADPs.Count > 0 Then
                ' A manager is generated only when the group already has components and at least
                ' one member.
                Me.SizingManager = AADPGridManager.GenerateFromRawADPs(Me.RawADPs, Me, Me.ADPLockedStates)
                ' When generation returns Nothing, the outline is rebuilt first and generation is
                ' tried once more with the updated geometry.
                If Me.SizingManager Is Nothing Then
                    'In the event that there is no grid manager to view, we need to calculate the outer geometry
                    Dim OuterGenShape As New GeneralShapeParametric
                    For Each ADP As AAdvacnedDrawingParametric In Me.ADPs()
                        For Each Component As IComponent In ADP.Components
                            Select Case Component.ComponentType
                                Case ComponentTypes.Line
                                    OuterGenShape.Components.Add(New LineComponent(CType(Component, LineComponent)))
                                Case ComponentTypes.Radius
                                    OuterGenShape.Components.Add(New RadiusComponent(CType(Component, RadiusComponent)))
                            End Select
                        Next
                    Next
                    Dim OuterADP As AAdvacnedDrawingParametric = OuterGenShape.GetOuterComponentsADP()
                    If OuterADP.Components.Count > 0 Then
                        Me.SimpleCopyFromExisting(OuterADP)
                    End If
                    Me.SizingManager = AADPGridManager.GenerateFromRawADPs(Me.RawADPs, Me, Me.ADPLockedStates) 'just redefine it now that the geometry is properly augmented
                End If
                ' A new manager is parented to the group, its validation errors are forwarded
                ' through SizingManagerValidationErrorOccured, and it is recalculated from the
                ' group; if both attempts returned Nothing, sizing is turned off.
                If Me.SizingManager IsNot Nothing Then
                    Me.SizingManager.ParentADP = Me
                    AddHandler Me.SizingManager.ValidationErrorOccured, AddressOf Me.SizingManagerValidationErrorOccured
                    Me.SizingManager.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                Else
                    Me.ResetSizingManager()
                    Me.ManageSizing = False
                End If
            End If
        Else
            ' With sizing off, any manager is discarded and the group takes the outline of its
            ' members.
            Me.ResetSizingManager()
            'In the event that there is no grid manager to view, we need to calculate the outer geometry
            Dim OuterGenShape As New GeneralShapeParametric
            For Each ADP As AAdvacnedDrawingParametric In Me.ADPs()
                For Each Component As IComponent In ADP.Components
                    Select Case Component.ComponentType
                        Case ComponentTypes.Line
                            OuterGenShape.Components.Add(New LineComponent(CType(Component, LineComponent)))
                        Case ComponentTypes.Radius
                            OuterGenShape.Components.Add(New RadiusComponent(CType(Component, RadiusComponent)))
                    End Select
                Next
            Next
            Dim OuterADP As AAdvacnedDrawingParametric = OuterGenShape.GetOuterComponentsADP()
            If OuterADP.Components.Count > 0 Then
                Me.SimpleCopyFromExisting(OuterADP)
            End If
        End If
        ' Cleared only after every stage above has read it, so one membership change triggers one
        ' rebuild.
        Me.AssignedADPsChanged = False
        ' The child that started this pass, given as LastRecalculationSource, is where the reverse
        ' walk begins.
        If RecalculationDirection = RecalculationDirections.FromChild Then Me.ApplyReverseMatchings(RecalculationSource, LastRecalculationSource, RecalculationDirection, LastRecalculationSource)
        ' Forward pass: each key is made to match every ADP in its list, and a key is recalculated
        ' from the group once if any of those calls returned True.
        For Each ADPMatching As KeyValuePair(Of AAdvacnedDrawingParametric, List(Of AAdvacnedDrawingParametric)) In Me.ADPMatchings
            Dim bDone As Boolean = False
            For Each MatchingADP As AAdvacnedDrawingParametric In ADPMatching.Value
                If ADPMatching.Key.MatchToADP(MatchingADP) Then bDone = True
            Next
            If bDone Then ADPMatching.Key.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        Next
    End Sub
    ''' <summary>
    ''' After the base filtering, locks size dimensions that the group's mode controls, then records
    ''' on an assigned window group whether tip-to-tip width or height was locked here.
    ''' </summary>
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As Dimension)
        MyBase.FilterAssignedDimension(SourceDimension)
        'Group Windows locked in a grid manager row with ManageSizing set to true
        Dim bTTTWidthLocked As Boolean = False
        Dim bTTTHeightLocked As Boolean = False
        Select Case SourceDimension.MeasurementKind
            ' With ManageSizing off, every one of these size measurements is locked.
            Case MeasurementTypes.TipToTipWidth, MeasurementTypes.TipToTipHeight, MeasurementTypes.CutoutWidth, MeasurementTypes.CutoutHeight, MeasurementTypes.CutoutDepth, MeasurementTypes.WindowGroupWidth, MeasurementTypes.WindowGroupHeight, MeasurementTypes.WindowGroupDepth, MeasurementTypes.FlexHorizontal, MeasurementTypes.FlexVertical, MeasurementTypes.FlexDepth
                If Not Me.ManageSizing Then
                    SourceDimension.Locked = True
                    If SourceDimension.MeasurementKind = MeasurementTypes.TipToTipWidth Then
                        bTTTWidthLocked = True
                    ElseIf SourceDimension.MeasurementKind = MeasurementTypes.TipToTipHeight Then
                        bTTTHeightLocked = True
                    End If
                End If
        End Select
        If Me.SizingManager IsNot Nothing Then
            ' A GrowSize row method locks tip-to-tip height and a GrowSize column method locks
            ' tip-to-tip width, whatever ManageSizing is set to.
            If SourceDimension.MeasurementKind = MeasurementTypes.TipToTipHeight AndAlso Me.SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize Then
                SourceDimension.Locked = True
                bTTTHeightLocked = True
            End If
            If SourceDimension.MeasurementKind = MeasurementTypes.TipToTipWidth AndAlso Me.SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize Then
                SourceDimension.Locked = True
                bTTTWidthLocked = True
            End If
            Select Case SourceDimension.BackendName
                Case "Sizing Method"

            End Select
        End If
        ' The flags reflect only locks set in this method, so a tip-to-tip dimension not locked
        ' here is written as False on the window group.
        Select Case SourceDimension.MeasurementKind
            Case MeasurementTypes.TipToTipWidth
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    SharedLibrary.SetCustomProperty(Me.AssignedWindowGroup, "TipToTip Width Locked", bTTTWidthLocked)
                End If
            Case MeasurementTypes.TipToTipHeight
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    SharedLibrary.SetCustomProperty(Me.AssignedWindowGroup, "TipToTip Height Locked", bTTTHeightLocked)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Relays a grid manager's validation error as the group's own.
    ''' </summary>
    Private Sub SizingManagerValidationErrorOccured(ByVal sender As Object, ByVal e As ValidationErrorOccuredEventArgs)
        Me.OnValidationErrorOccured(e.ErrorMessage)
    End Sub
    ''' <summary>
    ''' Writes elements in the order ManageSizing, RawADPs, ADPLockedStates, ADPMatchings,
    ''' SizingMethod, AssignedADPsChanged. Members are embedded in full, while lock states and
    ''' matchings refer to members only by ID, so on loading they can be resolved only against
    ''' RawADPs read before them.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        Writer.WriteStartElement("ManageSizing")
        Writer.WriteAttributeString(Me.SerializationAttributeValue, Me.ManageSizing.ToString)
        Writer.WriteEndElement()
        Writer.WriteStartElement("RawADPs")
        For Each RawADP As AAdvacnedDrawingParametric In Me.RawADPs()
            Writer.WriteRaw(RawADP.GetSerialization(ForStandard, ForHashCode))
        Next
        Writer.WriteEndElement()
        Writer.WriteStartElement("ADPLockedStates")
        For Each ADPLockedState As KeyValuePair(Of AAdvacnedDrawingParametric, Boolean) In Me.ADPLockedStates
            Writer.WriteStartElement("ADPLockedState")
            ' The key is the member's ID as text, the same form LoadCustomSerialization compares
            ' against.
            Writer.WriteAttributeString("ADPKey", ADPLockedState.Key.ID.ToString)
            Writer.WriteAttributeString("State", ADPLockedState.Value.ToString)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Writer.WriteStartElement("ADPMatchings")
        For Each ADPMatching As KeyValuePair(Of AAdvacnedDrawingParametric, List(Of AAdvacnedDrawingParametric)) In Me.ADPMatchings
            Writer.WriteStartElement("ADPMatching")
            Writer.WriteAttributeString("ADPKey", ADPMatching.Key.ID.ToString)
            Writer.WriteStartElement("MatchedADPKeys")
            For Each MatchedADP As AAdvacnedDrawingParametric In ADPMatching.Value
                Writer.WriteStartElement("MatchedADPKey")
                Writer.WriteAttributeString(Me.SerializationAttributeValue, MatchedADP.ID.ToString)
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Writer.WriteStartElement("SizingMethod")
        ' Stored as the enum's integer value.
        Writer.WriteAttributeString(Me.SerializationAttributeValue, CInt(Me.SizingMethod).ToString)
        Writer.WriteEndElement()
        Writer.WriteStartElement("AssignedADPsChanged")
        Writer.WriteAttributeString(Me.SerializationAttributeValue, Me.AssignedADPsChanged.ToString)
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Handles one child element per call and passes unknown names to the base; the returned error
    ''' text comes only from the base.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sCurrentError As String = ""
        Select Case SourceNode.Name
            Case "ManageSizing"
                ' Goes through the property setter, so ManageSizingChanged is raised when the
                ' loaded value differs.
                Me.ManageSizing = Boolean.Parse(FoundStandardValue)
            Case "RawADPs"
                ' Members are rebuilt from their embedded serializations without AddADP, so no
                ' lock flags are created here; those come from the ADPLockedStates element. Nodes
                ' that yield Nothing are dropped.
                Me.RawADPs.Clear()
                For Each ADPNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim NewADP As AAdvacnedDrawingParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(ADPNode, CheckPKUpdate)
                    If NewADP IsNot Nothing Then
                        NewADP.ParentADP = Me
                        Me.RawADPs.Add(NewADP)
                    End If
                Next
                ' Marks the group for a rebuild; a later AssignedADPsChanged element overwrites
                ' this with the saved value.
                Me.AssignedADPsChanged = True
            Case "ADPLockedStates"
                Me.ADPLockedStates.Clear()
                For Each ADPLockedStateNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim CurrentADP As AAdvacnedDrawingParametric = Nothing
                    Dim CurrentState As Boolean = False
                    For Each StateAttribute As System.Xml.XmlAttribute In ADPLockedStateNode.Attributes
                        Select Case StateAttribute.Name
                            Case "ADPKey"
                                ' IDs are compared as strings against members already loaded; a
                                ' key not found leaves CurrentADP as Nothing.
                                For Each RawADP As AAdvacnedDrawingParametric In Me.RawADPs
                                    If RawADP.ID.ToString = StateAttribute.Value Then
                                        CurrentADP = RawADP
                                        Exit For
                                    End If
                                Next
                            Case "State"
                                CurrentState = Boolean.Parse(StateAttribute.Value)
                        End Select
                    Next
                    ' Each ADPLockedState key may appear only once. An unresolved key leaves
                    ' CurrentADP as Nothing and the entry is skipped. A repeated one duplicates
                    ' a key, and Dictionary.Add throws on it.
                    If CurrentADP IsNot Nothing Then Me.ADPLockedStates.Add(CurrentADP, CurrentState)
                Next
            Case "ADPMatchings"
                ' An entry is kept only when its key and at least one target resolve to members;
                ' unresolved targets are skipped one by one. A key that appears twice makes
                ' Dictionary.Add throw.
                Me.ADPMatchings.Clear()
                For Each ADPMatchingNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim ADPKeyAttribute As System.Xml.XmlAttribute = ADPMatchingNode.Attributes("ADPKey")
                    Dim MatchedADPsNode As System.Xml.XmlNode = ADPMatchingNode.SelectSingleNode("MatchedADPKeys")
                    Dim MatchingADP As AAdvacnedDrawingParametric = Nothing
                    Dim MatchedADPs As New List(Of AAdvacnedDrawingParametric)
                    If ADPKeyAttribute IsNot Nothing Then
                        For Each LookupADP As AAdvacnedDrawingParametric In Me.RawADPs
                            If LookupADP.ID.ToString = ADPKeyAttribute.Value Then
                                MatchingADP = LookupADP
                                Exit For
                            End If
                        Next
                    End If
                    If MatchedADPsNode IsNot Nothing Then
                        For Each MatchedADPNode As System.Xml.XmlNode In MatchedADPsNode.ChildNodes
                            Dim CurrentADP As AAdvacnedDrawingParametric = Nothing
                            Dim MatchedADPAttribute As System.Xml.XmlAttribute = MatchedADPNode.Attributes(Me.SerializationAttributeValue)
                            If MatchedADPAttribute IsNot Nothing Then
                                For Each RawADP As AAdvacnedDrawingParametric In Me.RawADPs
                                    If RawADP.ID.ToString = MatchedADPAttribute.Value Then
                                        CurrentADP = RawADP
                                        Exit For
                                    End If
                                Next
                            End If
                            If CurrentADP IsNot Nothing Then MatchedADPs.Add(CurrentADP)
                        Next
                    End If
                    If MatchingADP IsNot Nothing AndAlso MatchedADPs.Count > 0 Then Me.ADPMatchings.Add(MatchingADP, MatchedADPs)
                Next
            Case "SizingMethod"
                ' The integer is converted back to the enum through the SizingMethod setter, so
                ' OnSizingMethodChanged runs when the value changes.
                Me.SizingMethod = CInt(FoundStandardValue)
            Case "AssignedADPsChanged"
                Me.AssignedADPsChanged = Boolean.Parse(FoundStandardValue)
            Case Else
                sCurrentError &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sCurrentError
    End Function
    ''' <summary>
    ''' Returns the base's child ADPs followed by each non-null member and, when SearchRecursively
    ''' is True, that member's own descendants right after it.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As WeltaRia.PKLibrary.AAdvacnedDrawingParametric()
        Dim lReturn As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        For Each CurrentADP As AAdvacnedDrawingParametric In Me.RawADPs
            If CurrentADP IsNot Nothing Then
                lReturn.Add(CurrentADP)
                If SearchRecursively Then lReturn.AddRange(CurrentADP.GetChildADPs(SearchRecursively))
            End If
        Next
        Return lReturn.ToArray
    End Function

End Class
