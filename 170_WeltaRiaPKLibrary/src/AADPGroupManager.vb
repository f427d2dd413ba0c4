' Groups several member drawing parametrics (ADPs) under one parent and recalculates the group as
' a single shape built from the line and radius components of its members. Members are added and
' removed through AddADP and RemoveADP, which keep the parent link, the optional locked flag and
' the matching lists consistent. When ManageSizing is on, EUEFManagerRecalculate builds a grid
' manager from the members and copies its results back into the group; it rebuilds that grid
' whenever the member set has changed since the last build. After recalculation, the matchings
' recalculate members whose MatchToADP reports a change. All of this state is written to and read
' back from XML, and members are stored before the locked states and matchings that refer to them
' by ID.
Imports ZALDETIA.Framework.Interface
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.RenderControl
Imports WeltaRia
Imports WeltaRia.WindowLibrary.WindowClasses

''' <summary>
''' Abstract base for group managers. Its recalculation runs through the EUEFManagerRecalculate
''' override below, and GenericADPGroupManager is the concrete form.
''' </summary>
Public MustInherit Class AADPGroupManager
    Inherits PKLibrary.AEUEFParametric

    ''' <summary>
    ''' Raised by the ManageSizing setter only when the value actually changes, before the
    ''' PropertyChanged notification.
    ''' </summary>
    Public Event ManageSizingChanged As EventHandler
    ''' <summary>
    ''' Raised after OnSizingMethodChanged has pushed the new method into any existing grid manager.
    ''' </summary>
    Public Event SizingMethodChanged As EventHandler

    Private bManageSizing As Boolean = False                       'ManageSizing True indicates that the ADPGroupManager can assign sizing, and ADD functions must be able to access grid cell sizes etc.
    ''' <summary>
    ''' Grid manager generated from the members while ManageSizing is on. It is Nothing whenever
    ''' sizing is not managed or the grid has been reset.
    ''' </summary>
    Private oSizingManager As PKLibrary.AADPGridManager = Nothing
    Private oRawADPs As New List(Of PKLibrary.AAdvacnedDrawingParametric)
    ''' <summary>
    ''' In this class entries are added by AddADP for a locked member and when loading. The
    ''' dictionary is passed to AADPGridManager.GenerateFromRawADPs when the grid is built.
    ''' </summary>
    Private oADPLockedStates As New Dictionary(Of PKLibrary.AAdvacnedDrawingParametric, Boolean)
    ''' <summary>
    ''' Keyed by a member, holding the members it is matched to. AddADPMatching(A, B) stores B under
    ''' A, and the recalculation then calls A.MatchToADP(B).
    ''' </summary>
    Private oADPMatchings As New Dictionary(Of PKLibrary.AAdvacnedDrawingParametric, List(Of PKLibrary.AAdvacnedDrawingParametric))
    Private oSizingMethod As ADPGroupSizingMethods = ADPGroupSizingMethods.KeepSize
    ''' <summary>
    ''' Set by AddADP, RemoveADP and loading, and cleared only after a new grid manager has been
    ''' generated, so a changed member set forces exactly one rebuild.
    ''' </summary>
    Private bAssignedADPsChanged As Boolean = False

#Region "  Constructors  "
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "  Public Readonly Properties  "
#Region "  High Level Settings  "
    ''' <summary>
    ''' Setting the value it already holds does nothing, so no events fire for repeated assignments.
    ''' </summary>
    Public Property ManageSizing() As Boolean
        Get
            Return bManageSizing
        End Get
        Set(ByVal value As Boolean)
            If bManageSizing <> value Then
                bManageSizing = value
                OnManageSizingChanged()
                OnPropertyChanged("ManageSizing")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only this class and its subclasses replace the grid manager. Callers outside can read it but
    ''' must go through ResetSizingManager or recalculation to change it.
    ''' </summary>
    Public Property SizingManager() As PKLibrary.AADPGridManager
        Get
            Return oSizingManager
        End Get
        Protected Set(ByVal value As PKLibrary.AADPGridManager)
            If oSizingManager IsNot value Then
                oSizingManager = value
                OnPropertyChanged("SizingManager")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The live list, not a copy, so subclasses that modify it bypass the parent and locked-state
    ''' bookkeeping done by AddADP and RemoveADP.
    ''' </summary>
    Protected ReadOnly Property RawADPs() As List(Of PKLibrary.AAdvacnedDrawingParametric)
        Get
            Return oRawADPs
        End Get
    End Property

    'Raw ADPs managing the group, bLocked value is for supmanaged ADPs when ADPGroupManager is used in grid.
    Protected ReadOnly Property ADPLockedStates() As Dictionary(Of PKLibrary.AAdvacnedDrawingParametric, Boolean)
        Get
            Return oADPLockedStates
        End Get
    End Property

    'Raw ADPs managing the group
    Public ReadOnly Property ADPs() As PKLibrary.AAdvacnedDrawingParametric()
        Get
            ' Returns a new array on each call, so callers can iterate it even while members are
            ' added or removed.
            Return RawADPs.ToArray
        End Get
    End Property

    'Useful in case when managed ADPs machims with ADPs outside of current groups
    Protected ReadOnly Property ADPMatchings() As Dictionary(Of PKLibrary.AAdvacnedDrawingParametric, List(Of PKLibrary.AAdvacnedDrawingParametric))
        Get
            Return oADPMatchings
        End Get
    End Property

    'SizingMethod defines whether the resizing of EUEFManager is required
    Public Property SizingMethod() As ADPGroupSizingMethods
        Get
            Return oSizingMethod
        End Get
        Set(ByVal value As ADPGroupSizingMethods)
            ' Only a real change reaches OnSizingMethodChanged, which may alter the grid manager's
            ' row and column methods.
            If oSizingMethod <> value Then
                oSizingMethod = value
                OnSizingMethodChanged()
                OnPropertyChanged("SizingMethod")
            End If
        End Set
    End Property

    'AssignedADPsChanged should be set False at the end of EUEFManagerRecalculate event, so that it would remain false if nothing changed after last recalculation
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

#Region "  Public Properties  "
    ''' <summary>
    ''' Rejects a member already in the list and returns False with nothing changed. Otherwise the
    ''' member gets this group as parent and the grid is marked for rebuild.
    ''' </summary>
    Public Function AddADP(ByVal SourceADP As PKLibrary.AAdvacnedDrawingParametric, ByVal [Locked] As Boolean) As Boolean
        If Not RawADPs.Contains(SourceADP) Then
            RawADPs.Add(SourceADP)                      'Raw ADPs managing the group
            SourceADP.ParentADP = Me                    'Set Parent ADP
            ' An unlocked member gets no entry at all, so the dictionary only ever gains True
            ' values through this path.
            If [Locked] Then ADPLockedStates(SourceADP) = True
            AssignedADPsChanged = True
            Return True
        End If
        Return False
    End Function

    'Removes raw ADP and dependent objects
    Public Function RemoveADP(ByVal SourceADP As PKLibrary.AAdvacnedDrawingParametric) As Boolean
        If RawADPs.Contains(SourceADP) Then
            RawADPs.Remove(SourceADP)
            SourceADP.ParentADP = Nothing
            ADPLockedStates.Remove(SourceADP)   'Remove ADPLocked state association if exists
            If ADPMatchings.ContainsKey(SourceADP) Then         'Remove ADPMatchings for the ADP if exist
                ADPMatchings.Remove(SourceADP)
            End If
            ' Only list contents are changed inside this loop, never the dictionary itself, so
            ' enumerating the dictionary stays valid. A key whose list becomes empty stays in the
            ' dictionary.
            For Each KeyValue As KeyValuePair(Of PKLibrary.AAdvacnedDrawingParametric, List(Of PKLibrary.AAdvacnedDrawingParametric)) In ADPMatchings
                If KeyValue.Value.Contains(SourceADP) Then
                    KeyValue.Value.Remove(SourceADP)
                End If
            Next
            AssignedADPsChanged = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both ADPs must already be members, otherwise False is returned and nothing is stored. The
    ''' list does not check for repeats, so adding the same pair twice stores the target twice.
    ''' </summary>
    Public Function AddADPMatching(ByVal MatchingADP As PKLibrary.AAdvacnedDrawingParametric, ByVal MatchToADP As PKLibrary.AAdvacnedDrawingParametric) As Boolean
        If RawADPs.Contains(MatchingADP) And RawADPs.Contains(MatchToADP) Then
            If Not ADPMatchings.ContainsKey(MatchingADP) Then
                ADPMatchings.Add(MatchingADP, New List(Of PKLibrary.AAdvacnedDrawingParametric))
            End If
            ' Always true after the block above, so any pair of members is accepted.
            If ADPMatchings.ContainsKey(MatchingADP) Then
                ADPMatchings(MatchingADP).Add(MatchToADP)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' List.Remove drops only the first occurrence, so a pair added twice needs two removals. An
    ''' emptied list stays under its key.
    ''' </summary>
    Public Function RemoveADPMatching(ByVal MatchingADP As PKLibrary.AAdvacnedDrawingParametric, ByVal MatchToADP As PKLibrary.AAdvacnedDrawingParametric) As Boolean
        If ADPMatchings.ContainsKey(MatchingADP) AndAlso ADPMatchings(MatchingADP).Contains(MatchToADP) Then
            ADPMatchings(MatchingADP).Remove(MatchToADP)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a copy of the targets, or Nothing, rather than an empty array, when the ADP has no
    ''' matching entry.
    ''' </summary>
    Public Function GetADPMatchings(ByVal MatchingADP As PKLibrary.AAdvacnedDrawingParametric) As PKLibrary.AAdvacnedDrawingParametric()
        If ADPMatchings.ContainsKey(MatchingADP) Then
            Return ADPMatchings(MatchingADP).ToArray
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Does nothing when there is no grid. Otherwise the next recalculation with ManageSizing on
    ''' has to generate a fresh grid.
    ''' </summary>
    Public Sub ResetSizingManager()
        'Removes previous SizingManager. Forces to recalculate the group again from scratch
        If SizingManager IsNot Nothing Then
            ' The handler is detached before Dispose so the discarded grid can no longer forward
            ' validation errors to this group.
            RemoveHandler SizingManager.ValidationErrorOccured, AddressOf SizingManagerValidationErrorOccured
            SizingManager.Dispose()
            SizingManager = Nothing
            ' Restores this group as the parent of every member once the grid is gone.
            For Each SourceADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                SourceADP.ParentADP = Me
            Next
        End If
    End Sub
#End Region

#Region "  Private Functions  "
    ''' <summary>Applies the matchings based on ADPMatchings list</summary>
    ''' <param name="LastRecalculationSource">Holds the ADP source of the passed RecalculatioSource</param>
    ''' <param name="SourceADP">Main ADP to search for in matching list</param>
    Private Sub ApplyReverseMatchings(ByVal RecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal LastRecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections, ByVal SourceADP As PKLibrary.AAdvacnedDrawingParametric)
        ' Recalculates each ADP listed under SourceADP whose MatchToADP(SourceADP) returns True,
        ' then recurses from that ADP. With ADPMatchings(A) = [B] and SourceADP = A,
        ' B.MatchToADP(A) is called, and if it returns True, B is recalculated and the walk
        ' continues from B. The chain ends only where MatchToADP returns False or an ADP has no
        ' entry.
        If ADPMatchings.ContainsKey(SourceADP) Then
            Dim bDoRecalculate As Boolean
            For Each MatchingADP As PKLibrary.AAdvacnedDrawingParametric In ADPMatchings(SourceADP)        'Holds the list of ADPMatchings for current ADP
                bDoRecalculate = False
                If MatchingADP.MatchToADP(SourceADP) Then
                    bDoRecalculate = True
                End If
                If bDoRecalculate Then
                    ' The recalculation is sent FromParent with this group as the last source, so
                    ' the member treats it as a push from the group.
                    MatchingADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    ApplyReverseMatchings(RecalculationSource, Me, RecalculationDirections.FromParent, MatchingADP)   'Apply the matchings for MatchingADP
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Passes the current grid manager as both the reference and the target, so the row and column
    ''' comparisons below find no difference and the work is done by the cell scan.
    ''' </summary>
    Private Function ApplySizingMethodToSizingManager() As Boolean
        Return ApplySizingMethodToSizingManager(SizingManager)
    End Function

    'Applies the sizing method to specified grid manage based on the one from specified sizing manager
    Private Function ApplySizingMethodToSizingManager(ByVal SourceGridManager As PKLibrary.AADPGridManager) As Boolean
        'Apply sizing method for row and column sizing
        Dim bIsReset As Boolean = False

        If SizingManager.RowSizingMethod <> SourceGridManager.RowSizingMethod Then
            ' Only KeepSize and GrowSize are copied. Any other method leaves the target unchanged,
            ' but it is still reported as reset.
            Select Case SizingManager.RowSizingMethod
                Case ADPGridSizingMethods.KeepSize
                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                Case ADPGridSizingMethods.GrowSize
                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
            End Select
            bIsReset = True
        End If
        If SizingManager.ColumnSizingMethod <> SourceGridManager.ColumnSizingMethod Then
            Select Case SizingManager.ColumnSizingMethod
                Case ADPGridSizingMethods.KeepSize
                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                Case ADPGridSizingMethods.GrowSize
                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
            End Select
            bIsReset = True
        End If

        'Search for grid managers assigned to sub-ADPs
        If Not RawADPs.Contains(SourceGridManager) Then
            For iRow As Integer = 0 To SourceGridManager.RowCount - 1
                For iColumn As Integer = 0 To SourceGridManager.ColumnCount - 1
                    Dim oADP As PKLibrary.AAdvacnedDrawingParametric = SourceGridManager.GetCellADP(iRow, iColumn)
                    If oADP IsNot Nothing AndAlso oADP.ADPManagerType = ADPManagerTypes.GridManager Then
                        If ApplySizingMethodToSizingManager(CType(oADP, PKLibrary.AADPGridManager)) Then
                            oADP.Recalculate(Me, oADP.ParentADP, RecalculationDirections.FromParent)
                        End If
                    End If
                Next
            Next
        End If

        'Return result of sizing method application
        Return bIsReset
    End Function
#End Region

#Region "  Overriden Methods  "
    ''' <summary>
    ''' Identifies this object as a group manager. The cell scan above checks for GridManager
    ''' instead, so groups placed in cells are not descended into.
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
        ' The grid only exists while sizing is managed, so with no grid there is nothing to
        ' synchronise and only the event is raised.
        If SizingManager IsNot Nothing Then
            ApplySizingMethodToSizingManager()
        End If
        RaiseEvent SizingMethodChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Builds the group outline from all members, then either drives a grid manager (ManageSizing
    ''' on) or takes the outline directly as the group's size, before running the base recalculation
    ''' and the matchings.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal LastRecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Dim PrevGroupShape As New GeneralShapeParametric
        'Get the previously saved group maximum dimensions 

        Dim GroupShape As New GeneralShapeParametric
        'Add the components orientated into group

        For Each rawADP As PKLibrary.AAdvacnedDrawingParametric In ADPs

            'Add RawADPs components to GroupShape components
            For Each CurrentComponent As IComponent In rawADP.Components
                ' Only line and radius components make up the outline, and any other component
                ' type is ignored. New components are constructed, so GroupShape does not hold the
                ' members' own component objects.
                Select Case CurrentComponent.ComponentType
                    Case ComponentTypes.Line
                        GroupShape.Components.Add(New LineComponent(CType(CurrentComponent, LineComponent)))
                    Case ComponentTypes.Radius
                        GroupShape.Components.Add(New RadiusComponent(CType(CurrentComponent, RadiusComponent)))
                    Case Else

                End Select
            Next
        Next

        ' Despite the name, this is the outer outline of the components just collected, and it is
        ' used both to generate the grid and as the group's dimensions when sizing is not managed.
        PrevGroupShape = CType(GroupShape.GetOuterComponentsADP(), GeneralShapeParametric)


        'Get the current group maximum dimensions
        If PrevGroupShape.Components.Count > 0 AndAlso PrevGroupShape.Shape = ExtendedShapes.NotSpecified AndAlso ManageSizing Then
            ManageSizing = False
        End If
        If ManageSizing Then
            ' A changed member set makes the old grid stale, so it is discarded and regenerated
            ' below.
            If AssignedADPsChanged Then
                ResetSizingManager()
            End If
            If SizingManager Is Nothing Then
                'SizingManager does not exists, so creates GridManager from existing assignments
                SizingManager = AADPGridManager.GenerateFromRawADPs(RawADPs, PrevGroupShape, ADPLockedStates)
                If SizingManager IsNot Nothing Then
                    'Copy properties from GridManager
                    SimpleCopyFromExisting(SizingManager)
                    SizingManager.ParentADP = Me

                    AddHandler SizingManager.ValidationErrorOccured, AddressOf SizingManagerValidationErrorOccured
                    SizingManager.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                Else
                    ManageSizing = False
                    'Make sure that all ADPs have ADPManager parent
                    For Each SourceADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                        SourceADP.ParentADP = Me
                    Next
                End If
                ' Cleared after both outcomes of the generation attempt, so a failed grid build is
                ' not retried until the members change again.
                AssignedADPsChanged = False
            Else
                ' A change coming up from a child has already been calculated inside the grid, so
                ' the group only copies the grid's results. Any other direction pushes the group's
                ' values down, recalculates the grid and copies the outcome back.
                Select Case RecalculationDirection
                    Case RecalculationDirections.FromChild
                        'Copy properties from GridManager
                        SimpleCopyFromExisting(SizingManager)
                    Case Else
                        SizingManager.SimpleCopyFromExisting(Me)
                        SizingManager.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                        'Copy properties back from GridManager
                        SimpleCopyFromExisting(SizingManager)
                End Select
            End If
        Else
            'Group sizing is not managed by ADPGroupManager
            If SizingManager IsNot Nothing Then
                ' Sizing was switched off while a grid existed, so the grid is disposed and the
                ' members are parented to the group again.
                SizingManager.Dispose()
                SizingManager = Nothing
                'Make sure that all ADPs have ADPManager parent
                For Each SourceADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                    SourceADP.ParentADP = Me
                Next
            End If
        End If

        'Now we ensure all aSizingManager related updates are made, then check if that is missing at this stage
        If Not ManageSizing Then
            ' Final guard that no grid survives when management is off, re-parenting the members
            ' if one does.
            If SizingManager IsNot Nothing Then
                SizingManager = Nothing
                'Make sure that all ADPs have ADPManager parent
                For Each SourceADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                    SourceADP.ParentADP = Me
                Next
            End If
            ' Without a grid, the group's dimensions come straight from the outline. An empty
            ' outline, for example with no line or radius components, leaves the current values
            ' untouched.
            If PrevGroupShape.Components.Count > 0 Then
                'Retrieve maximum dimensions of the whole group
                SimpleCopyFromExisting(PrevGroupShape)
            End If
        End If

        ' The base recalculation runs only after the sizing state is settled, so it sees the final
        ' dimensions.
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        'Apply matchings if RecalculationDirection is FromChild
        If RecalculationDirection = RecalculationDirections.FromChild Then
            ' The child that triggered the update is the starting point, so members matched to it
            ' follow its change.
            ApplyReverseMatchings(RecalculationSource, LastRecalculationSource, RecalculationDirection, LastRecalculationSource)
        End If

        'Apply reverse matches for the overall group considering all cases when there is direction from child to parent updates
        For Each KeyValue As KeyValuePair(Of PKLibrary.AAdvacnedDrawingParametric, List(Of PKLibrary.AAdvacnedDrawingParametric)) In ADPMatchings
            Dim bDoRecalculate As Boolean = False
            For Each MatchADP As PKLibrary.AAdvacnedDrawingParametric In KeyValue.Value
                If KeyValue.Key.MatchToADP(MatchADP) Then
                    bDoRecalculate = True
                End If
            Next
            If bDoRecalculate Then
                KeyValue.Key.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        Next

    End Sub

    'Filter Dimension based on properties
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As WeltaRia.Dimension)
        ' Width and height measurements are locked whenever this group is not managing sizing,
        ' because its size then comes from the member outline. With a grid, they are locked only
        ' along the axis the grid grows.
        MyBase.FilterAssignedDimension(SourceDimension)
        Dim bLockedWidth, bLockedHeight As Boolean
        bLockedWidth = False
        bLockedHeight = False
        Select Case SourceDimension.MeasurementKind
            Case WeltaRia.MeasurementTypes.TipToTipWidth, WeltaRia.MeasurementTypes.TipToTipHeight, WeltaRia.MeasurementTypes.WidthOpposingLine, WeltaRia.MeasurementTypes.HeightOpposingLine
                If Not ManageSizing Then
                    SourceDimension.Locked = True

                    ' The opposing-line kinds are locked above but leave both flags False, so they
                    ' never set the custom properties below to True.
                    Select Case SourceDimension.MeasurementKind
                        Case WeltaRia.MeasurementTypes.TipToTipWidth
                            bLockedWidth = True
                        Case WeltaRia.MeasurementTypes.TipToTipHeight
                            bLockedHeight = True
                    End Select
                End If
        End Select
        ' Example: with ManageSizing on and ColumnSizingMethod GrowSize, a TipToTipWidth dimension
        ' skips the first block, is locked here, and sets bLockedWidth to True.
        If SizingManager IsNot Nothing Then
            If SourceDimension.MeasurementKind = WeltaRia.MeasurementTypes.TipToTipHeight AndAlso SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize Then
                SourceDimension.Locked = True
                bLockedHeight = True
            End If
            If SourceDimension.MeasurementKind = WeltaRia.MeasurementTypes.TipToTipWidth AndAlso SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize Then
                SourceDimension.Locked = True
                bLockedWidth = True
            End If
            Select Case SourceDimension.BackendName
                Case "Sizing Method"
                Case Else
            End Select
        End If

        ' Mirrors the final lock state onto the assigned window group, writing False when neither
        ' rule above locked the dimension. It applies only when the group is assigned to a window
        ' group.
        Select Case SourceDimension.MeasurementKind
            Case WeltaRia.MeasurementTypes.TipToTipWidth
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    SharedLibrary.SetCustomProperty(Me.AssignedWindowGroup, "TipToTip Width Locked", bLockedWidth)
                End If
            Case WeltaRia.MeasurementTypes.TipToTipHeight
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    SharedLibrary.SetCustomProperty(Me.AssignedWindowGroup, "TipToTip Height Locked", bLockedHeight)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Forwards the grid manager's validation errors through this group's own error path. It is
    ''' subscribed when a grid is generated and detached in ResetSizingManager.
    ''' </summary>
    Private Sub SizingManagerValidationErrorOccured(ByVal sender As Object, ByVal e As PKLibrary.AAdvacnedDrawingParametric.ValidationErrorOccuredEventArgs)
        OnValidationErrorOccured(e.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Writes the members before the locked states and matchings because those refer to members by
    ''' ID, and LoadCustomSerialization resolves the IDs against the members that have already been
    ''' loaded.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("ManageSizing")
        Writer.WriteAttributeString("Value", ManageSizing.ToString)
        Writer.WriteEndElement()


        Writer.WriteStartElement("RawADPs")
        For Each oADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
            ' Each member's serialization is written as raw XML inside RawADPs, so it becomes a
            ' child element that GetADPFromSerialization reads back.
            Writer.WriteRaw(oADP.GetSerialization(ForStandard, ForHashCode))
        Next
        Writer.WriteEndElement()

        Writer.WriteStartElement("ADPLockedStates")
        For Each KeyValue As KeyValuePair(Of PKLibrary.AAdvacnedDrawingParametric, Boolean) In ADPLockedStates
            Writer.WriteStartElement("ADPLockedState")
            ' Stored by ID rather than by object. Loading matches this text against ID.ToString of
            ' the loaded members.
            Writer.WriteAttributeString("ADPKey", KeyValue.Key.ID.ToString)
            Writer.WriteAttributeString("State", KeyValue.Value.ToString)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Writer.WriteStartElement("ADPMatchings")
        For Each KeyValue As KeyValuePair(Of PKLibrary.AAdvacnedDrawingParametric, List(Of PKLibrary.AAdvacnedDrawingParametric)) In ADPMatchings
            Writer.WriteStartElement("ADPMatching")
            Writer.WriteAttributeString("ADPKey", KeyValue.Key.ID.ToString)
            Writer.WriteStartElement("MatchedADPKeys")
            For Each MatchingADP As PKLibrary.AAdvacnedDrawingParametric In KeyValue.Value
                Writer.WriteStartElement("MatchedADPKey")
                Writer.WriteAttributeString("Value", MatchingADP.ID.ToString)
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Writer.WriteStartElement("SizingMethod")
        ' Stored as the enum's integer value, and read back with CInt and a cast.
        Writer.WriteAttributeString("Value", CInt(SizingMethod).ToString)
        Writer.WriteEndElement()


        Writer.WriteStartElement("AssignedADPsChanged")
        Writer.WriteAttributeString("Value", AssignedADPsChanged.ToString)
        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Called once per child node and dispatched on the node name. Unknown names go to the base
    ''' class, whose result text is appended to the return value.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim strResults As String = ""

        Select Case SourceNode.Name
            Case "ManageSizing"
                ' Boolean.Parse throws on text other than True or False. Assigning through the
                ' property raises ManageSizingChanged.
                ManageSizing = Boolean.Parse(FoundStandardValue)
            Case "RawADPs"
                ' Clears only the members, while the locked states and matchings are cleared in
                ' their own cases. Nodes that yield Nothing are skipped, and AssignedADPsChanged
                ' forces a grid rebuild on the next recalculation.
                RawADPs.Clear()
                For Each oADPNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim SourceADP As PKLibrary.AAdvacnedDrawingParametric = PKLibrary.AAdvacnedDrawingParametric.GetADPFromSerialization(oADPNode, CheckPKUpdate)
                    If SourceADP IsNot Nothing Then
                        SourceADP.ParentADP = Me
                        RawADPs.Add(SourceADP)
                    End If
                Next
                AssignedADPsChanged = True
            Case "ADPLockedStates"
                ' Resolving IDs depends on RawADPs having been loaded first, which is the order
                ' AppendCustomSerialization writes.
                ADPLockedStates.Clear()
                For Each oADPNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim oADP As PKLibrary.AAdvacnedDrawingParametric = Nothing
                    Dim bLocked As Boolean = False
                    For Each oADPStateAttrib As Xml.XmlAttribute In oADPNode.Attributes
                        Select Case oADPStateAttrib.Name
                            Case "ADPKey"
                                For Each rawADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                                    If rawADP.ID.ToString = oADPStateAttrib.Value Then
                                        oADP = rawADP
                                        Exit For
                                    End If
                                Next
                            Case "State"
                                bLocked = Boolean.Parse(oADPStateAttrib.Value)
                        End Select
                    Next
                    ' Each ADPLockedState may name a loaded member only once. An unresolved ID
                    ' is skipped; Dictionary.Add throws on a repeated one.
                    If oADP IsNot Nothing Then ADPLockedStates.Add(oADP, bLocked)
                Next
            Case "ADPMatchings"
                ' A matching whose key ID cannot be resolved, or whose targets all fail to
                ' resolve, is dropped. A repeated key ID makes Dictionary.Add throw.
                ADPMatchings.Clear()
                For Each oADPMatchingNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim oADPAttrib As Xml.XmlAttribute = oADPMatchingNode.Attributes("ADPKey")
                    Dim oADPMatchedADPsNode As Xml.XmlNode = oADPMatchingNode.SelectSingleNode("MatchedADPKeys")
                    Dim oMatchingADP As PKLibrary.AAdvacnedDrawingParametric = Nothing
                    Dim oMatchedADPs As New List(Of PKLibrary.AAdvacnedDrawingParametric)
                    If oADPAttrib IsNot Nothing Then
                        For Each rawADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                            If rawADP.ID.ToString = oADPAttrib.Value Then
                                oMatchingADP = rawADP
                                Exit For
                            End If
                        Next
                    End If
                    If oADPMatchedADPsNode IsNot Nothing Then
                        For Each oMatchingADPNode As Xml.XmlNode In oADPMatchedADPsNode.ChildNodes
                            Dim oMatchedADP As PKLibrary.AAdvacnedDrawingParametric = Nothing
                            Dim oADPMatchingAttrib As Xml.XmlAttribute = oMatchingADPNode.Attributes("Value")
                            If oADPMatchingAttrib IsNot Nothing Then
                                For Each rawADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
                                    If rawADP.ID.ToString = oADPMatchingAttrib.Value Then
                                        oMatchedADP = rawADP
                                        Exit For
                                    End If
                                Next
                            End If
                            If oMatchedADP IsNot Nothing Then
                                oMatchedADPs.Add(oMatchedADP)
                            End If
                        Next
                    End If
                    If oMatchingADP IsNot Nothing AndAlso oMatchedADPs.Count > 0 Then
                        ADPMatchings.Add(oMatchingADP, oMatchedADPs)
                    End If
                Next
            Case "SizingMethod"
                ' Goes through the property, so any existing grid manager receives the loaded
                ' method at once.
                SizingMethod = CType(CInt(FoundStandardValue), ADPGroupSizingMethods)
            Case "AssignedADPsChanged"
                ' Loaded after RawADPs in the written order, so this value overrides the True set
                ' when the members were loaded.
                AssignedADPsChanged = Boolean.Parse(FoundStandardValue)
            Case Else
                strResults &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return strResults
    End Function

    ''' <summary>
    ''' Returns the base class's children followed by each non-null member, and each member's own
    ''' descendants after it when SearchRecursively is True.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim lChildADPs As New List(Of PKLibrary.AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        For Each oADP As PKLibrary.AAdvacnedDrawingParametric In RawADPs
            If oADP IsNot Nothing Then
                lChildADPs.Add(oADP)
                If SearchRecursively Then
                    lChildADPs.AddRange(oADP.GetChildADPs(SearchRecursively))
                End If
            End If
        Next
        Return lChildADPs.ToArray
    End Function
#End Region
End Class

''' <summary>
''' Concrete group manager with no additions, used where a plain, instantiable group is needed.
''' </summary>
Public Class GenericADPGroupManager
    Inherits PKLibrary.AADPGroupManager

    Public Sub New()
        MyBase.New()
    End Sub

End Class
