' Models an entry door system as a parametric drawing made of door frames, transom frames and
' mullions, and keeps it in step with an assigned windowset. For the child-frame sync key, the
' windowset's windows and mulls are read into a private skeleton and compared by reference with
' the current children; when they differ, the five child lists are rebuilt and every child is
' reparented to this object. For the tip-to-tip sync key, the measurement type and offsets come
' from handlers of RequestTipToTipSettings, and a detected change is held as pending until the
' sync-from step applies and logs it. Recalculate lays out door frames in a row, places the first
' horizontal mull after them, sizes match-lower transoms to fill the door span, lays out transom
' frames, and then takes the system's size and arc values from the combined extents. Cloning,
' drawing and child enumeration all walk the same child lists.
Option Explicit On
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Text
Imports ZALDETIA.CommonLibrary

#Region " EDS System Parametric "

Public Class EdsSystemAdp
    Inherits WeltaRia.PKLibrary.AEdsAdp

#Region "variables"

    ''' <summary>
    ''' Key under which the constructor registers the surround adorner; CopyFromExisting replaces
    ''' the whole adorner dictionary, keys included, from the source system.
    ''' </summary>
    Public Const BrickmouldAdornerKey As String = "BrickmouldAdorner"

    ''' <summary>
    ''' Created lazily by the matching properties below, so code inside this class should go through
    ''' the properties rather than these fields, which can still be Nothing.
    ''' </summary>
    Private mHorizontalMulls As List(Of AMullADP)
    Private mVerticalMullsBetweenTransoms As List(Of AMullADP)
    Private mVerticalMullsBetweenDoorFrames As List(Of AMullADP)

    Private mDoorFrameAdps As New List(Of WeltaRia.PKLibrary.EdsFrameAdp)
    Private mTransomFrameAdps As New List(Of WeltaRia.PKLibrary.EdsFrameAdp)
    ''' <summary>
    ''' Tip-to-tip type and offsets as last applied by SyncFromTipToTipSettings; SyncTipToTipNeeded
    ''' compares a fresh request against them.
    ''' </summary>
    Private mTipToTipType As WeltaRia.TipToTipTypes
    Private mTipToTipOffsets As Dictionary(Of WeltaRia.TipToTipTypes, OffsetSettings)
    ''' <summary>
    ''' Pending request captured by SyncTipToTipNeeded when a change is found and consumed by
    ''' SyncFromTipToTipSettings, which clears it again.
    ''' </summary>
    Private syncTipToTip As EdsSystemAdp.RequestTipToTipSettingsEventArgs
    ''' <summary>
    ''' Set when a tip-to-tip change is found so later checks report a sync without raising the
    ''' event again; only SyncToAssignedOther clears it, for the TipToTip key.
    ''' </summary>
    Private syncTipToTipToAssigned As Boolean = False
#End Region

#Region " Dynamic Data Exchange Keys "
    ''' <summary>
    ''' Names of the extra sync keys. ResetPropertyBindings registers them, and the three sync
    ''' overrides route them to this class's own handlers.
    ''' </summary>
    Protected Structure SyncKey
        Public Const ChildFrames As String = "EDS Child Frames"
        Public Const TipToTip As String = "TipToTip Type/Offsets"
    End Structure
#End Region

    Public Event CalculateTipToTip(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Handlers receive event args whose OffsetsByType starts empty; they fill it and may change
    ''' SelectedType, and SyncTipToTipNeeded reads both back after the event returns.
    ''' </summary>
    Public Event RequestTipToTipSettings(ByVal sender As Object, ByVal e As WeltaRia.PKLibrary.EdsSystemAdp.RequestTipToTipSettingsEventArgs)

#Region " Properties "
    Public Overrides Property Shape() As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get
        Set(ByVal value As ExtendedShapes)
            ' Only shapes listed in SupportedShapes are accepted; any other value throws before
            ' the base property is touched, so the stored shape never changes on failure.
            If IsShapeSupported(value) Then
                MyBase.Shape = value
            Else
                Throw New NotImplementedException(String.Format("Entry Door System does not support the {0} shape", value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, created on first access, so callers that add or remove items change
    ''' this system's children directly.
    ''' </summary>
    Public ReadOnly Property HorizontalMulls() As List(Of AMullADP)
        Get
            If mHorizontalMulls Is Nothing Then
                mHorizontalMulls = New List(Of AMullADP)
            End If
            Return mHorizontalMulls
        End Get
    End Property

    Public ReadOnly Property VerticalMullsBetweenTransoms() As List(Of AMullADP)
        Get
            If mVerticalMullsBetweenTransoms Is Nothing Then
                mVerticalMullsBetweenTransoms = New List(Of AMullADP)
            End If
            Return mVerticalMullsBetweenTransoms
        End Get
    End Property

    Public ReadOnly Property VerticalMullsBetweenDoorFrames() As List(Of AMullADP)
        Get
            If mVerticalMullsBetweenDoorFrames Is Nothing Then
                mVerticalMullsBetweenDoorFrames = New List(Of AMullADP)
            End If
            Return mVerticalMullsBetweenDoorFrames
        End Get
    End Property

    ''' <summary>
    ''' The setter needs a List(Of EdsFrameAdp). Any other IList implementation makes DirectCast
    ''' throw InvalidCastException, and Nothing leaves the field Nothing.
    ''' </summary>
    Public Property DoorFrameAdps() As IList(Of EdsFrameAdp)
        Get
            Return mDoorFrameAdps
        End Get
        Set(ByVal value As IList(Of EdsFrameAdp))
            mDoorFrameAdps = DirectCast(value, List(Of EdsFrameAdp))
        End Set
    End Property

    Public Property TransomFrameAdps() As IList(Of EdsFrameAdp)
        Get
            Return mTransomFrameAdps
        End Get
        Set(ByVal value As IList(Of EdsFrameAdp))
            mTransomFrameAdps = DirectCast(value, List(Of EdsFrameAdp))
        End Set
    End Property

    ''' <summary>
    ''' Prefers the first door frame and falls back to the first transom frame, or Nothing when both
    ''' lists are empty.
    ''' </summary>
    Public ReadOnly Property FirstFrameAdp() As EdsFrameAdp
        Get
            If DoorFrameAdps.Count <> 0 Then
                Return DoorFrameAdps.First()
            End If
            Return TransomFrameAdps.FirstOrDefault()
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Adorners are drawn only while DrawParametric is False (see DrawMeLayers), which is why it is
    ''' set False here after the brickmould adorner is registered.
    ''' </summary>
    Public Sub New()
        DoorFrameAdps = New List(Of EdsFrameAdp)
        AutoCalculateShape = False
        SyncingEnabled = True
        Adorners.Add(BrickmouldAdornerKey, New SurroundAdorner(Me, "Brickmould"))
        DrawParametric = False
    End Sub

#Region " Logging data overrides "
    ''' <summary>
    ''' Adds additional synchonized Properties for DDX syncing between ADPs
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ResetPropertyBindings()


        MyBase.ResetPropertyBindings()


        ' The keys are registered with no target so the sync machinery asks the overrides below
        ' about them instead of comparing a plain property.
        PropertyToOther.Add(SyncKey.ChildFrames, Nothing)
        PropertyToOther.Add(SyncKey.TipToTip, Nothing)

    End Sub

    ''' <summary>
    ''' Modifies the sync code for non-standard properties
    ''' </summary>
    ''' <param name="PropertyName">Name of the property to be tested</param>
    ''' <param name="TargetOther">Target Other</param>
    ''' <returns>Whether or not the property should be synched back to the Other</returns>
    ''' <remarks></remarks>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case SyncKey.ChildFrames
                ' Reports a change when the windowset's door, transom and mull layout no longer
                ' matches the current children by reference.
                Return SyncFromAssignedChildFramesNeeded()
            Case SyncKey.TipToTip
                Return SyncTipToTipNeeded()
            Case Else
                Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
        End Select
    End Function

    ''' <summary>
    ''' Modifies the sync-from-assigned code for non-standard properties
    ''' </summary>
    ''' <param name="PropertyName">Name of the property to be synched</param>
    ''' <param name="TargetOther">Other Object</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case SyncKey.ChildFrames
                SyncFromAssignedChildFrames()
            Case SyncKey.TipToTip
                SyncFromTipToTipSettings()
            Case Else
                MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
        End Select
    End Sub

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        Select Case PropertyName
            Case SyncKey.TipToTip
                ' Nothing is pushed to the windowset for tip-to-tip; this only clears the flag so
                ' the next check raises the request again.
                syncTipToTipToAssigned = False
            Case Else
                MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        End Select
    End Sub
#End Region

#Region " Sync Child Frames "
    ''' <summary>
    ''' Builds a skeleton from the windowset and compares each list by reference identity, returning
    ''' True at the first difference. Door frames are matched against DoorFrameAdps and transom
    ''' frames against TransomFrameAdps, index by index. When no skeleton can be built, the result
    ''' is False, so a windowset with an unrecognised layout never triggers a rebuild.
    ''' </summary>
    Private Function SyncFromAssignedChildFramesNeeded() As Boolean
        Dim sOther As EdsSystemSkeleton = DetermineSkeletonFromWindowset()

        If sOther IsNot Nothing Then
            If Not SameObjectsInSameOrder(VerticalMullsBetweenTransoms, sOther.VerticalMullsBetweenTransoms) Then Return True
            If Not SameObjectsInSameOrder(VerticalMullsBetweenDoorFrames, sOther.VerticalMullsBetweenDoorFrames) Then Return True
            If Not SameObjectsInSameOrder(HorizontalMulls, sOther.HorizontalMulls) Then Return True

            'Check for change within door frames
            If sOther.DoorFrames.Count <> DoorFrameAdps.Count Then Return True
            ' The earlier count check makes both indexes valid here; skeleton doors and transoms
            ' are compared with the frame's Units list.
            For iIndex As Integer = 0 To sOther.DoorFrames.Count - 1
                If Not SameObjectsInSameOrder(sOther.DoorFrames(iIndex).Doors, DoorFrameAdps(iIndex).Units) Then Return True
                If Not SameObjectsInSameOrder(sOther.DoorFrames(iIndex).Mulls, DoorFrameAdps(iIndex).Mulls) Then Return True
            Next

            'Check for change within transom frames
            If sOther.TransomFrames.Count <> TransomFrameAdps.Count Then Return True
            For iIndex As Integer = 0 To sOther.TransomFrames.Count - 1
                If Not SameObjectsInSameOrder(sOther.TransomFrames(iIndex).Transoms, TransomFrameAdps(iIndex).Units) Then Return True
                If Not SameObjectsInSameOrder(sOther.TransomFrames(iIndex).Mulls, TransomFrameAdps(iIndex).Mulls) Then Return True
            Next
        End If


        Return False
    End Function

    ''' <summary>
    ''' Compares by reference, not Equals, so a cloned mull counts as a change. Nothing on either
    ''' side yields False, so it reads as changed, and two empty lists yield True.
    ''' </summary>
    Private Shared Function SameObjectsInSameOrder(ByVal list1 As IList, ByVal list2 As IList) As Boolean
        If list1 Is Nothing OrElse list2 Is Nothing Then Return False
        If list1.Count <> list2.Count Then Return False
        For iIndex As Integer = 0 To list1.Count - 1
            If Not list1.Item(iIndex) Is list2.Item(iIndex) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds every child list from a freshly built skeleton and reparents each mull, door and
    ''' transom to this system. New frame ADPs are created each time, so any frame state not carried
    ''' by its units and mulls is discarded. It expects DetermineSkeletonFromWindowset to return a
    ''' skeleton, as it does whenever SyncFromAssignedChildFramesNeeded reported a change.
    ''' </summary>
    Private Sub SyncFromAssignedChildFrames()
        Dim sCurrent As EdsSystemSkeleton = DetermineSkeletonFromWindowset()
        Dim nFrameAdp As EdsFrameAdp

        HorizontalMulls.Clear()
        For Each mm As AMullADP In sCurrent.HorizontalMulls
            mm.ParentADP = Me
            HorizontalMulls.Add(mm)
        Next

        VerticalMullsBetweenDoorFrames.Clear()
        For Each mm As AMullADP In sCurrent.VerticalMullsBetweenDoorFrames
            mm.ParentADP = Me
            VerticalMullsBetweenDoorFrames.Add(mm)
        Next

        VerticalMullsBetweenTransoms.Clear()
        For Each vmm As AMullADP In sCurrent.VerticalMullsBetweenTransoms
            vmm.ParentADP = Me
            VerticalMullsBetweenTransoms.Add(vmm)
        Next

        DoorFrameAdps.Clear()
        For Each fs As EdsDoorFrameSkeleton In sCurrent.DoorFrames
            nFrameAdp = New EdsFrameAdp
            nFrameAdp.ParentADP = Me

            ' The frame is added before it is filled; the units and mulls go into the frame's own
            ' Units and Mulls lists.
            DoorFrameAdps.Add(nFrameAdp)

            For Each drAdp As EdsDoorAdp In fs.Doors
                drAdp.ParentADP = Me
                nFrameAdp.Units.Add(drAdp)
            Next

            For Each mm As AMullADP In fs.Mulls
                mm.ParentADP = Me
                nFrameAdp.Mulls.Add(mm)
            Next
        Next

        TransomFrameAdps.Clear()
        For Each fs As EdsTransomFrameSkeleton In sCurrent.TransomFrames
            nFrameAdp = New EdsFrameAdp
            nFrameAdp.ParentADP = Me

            TransomFrameAdps.Add(nFrameAdp)

            For Each drAdp As EdsTransomAdp In fs.Transoms
                drAdp.ParentADP = Me
                nFrameAdp.Units.Add(drAdp)
            Next

            For Each mm As AMullADP In fs.Mulls
                mm.ParentADP = Me
                nFrameAdp.Mulls.Add(mm)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing unless the windowset fits the expected layout. Every mull needs an AMullADP,
    ''' and every window must carry a door or transom ADP. All doors must come before any transom in
    ''' window order, and each door or transom after the first needs a left mull from the
    ''' windowset's own mull list. That left mull is then what separates it from the previous unit.
    ''' </summary>
    Private Function DetermineSkeletonFromWindowset() As EdsSystemSkeleton
        If AssignedWindowset Is Nothing OrElse AssignedWindowset.Windows.Count = 0 Then
            Return Nothing
        End If

        Dim lDoors As New List(Of EdsDoorAdp)
        Dim lTransoms As New List(Of EdsTransomAdp)
        Dim lAllMulls As New List(Of AMullADP)
        Dim lDoorMulls As New List(Of AMullADP)
        Dim lTransomMulls As New List(Of AMullADP)

        For Each oMull As WeltaRia.Mull In AssignedWindowset.mulls
            Dim mm As AMullADP = TryCast(oMull.ADP, AMullADP)
            ' A single mull without a mull ADP rejects the whole windowset, so no partial skeleton
            ' is ever produced.
            If mm Is Nothing Then Return Nothing
            lAllMulls.Add(mm)
        Next

        For Each oWindow As WeltaRia.AWindow In AssignedWindowset.Windows
            Dim drAdp As EdsDoorAdp = TryCast(oWindow.ADP, EdsDoorAdp)
            Dim trAdp As EdsTransomAdp = TryCast(oWindow.ADP, EdsTransomAdp)
            If drAdp IsNot Nothing Then
                lDoors.Add(drAdp)
                ' A door found after any transom breaks the ordering rule, because the grouping
                ' below assumes doors first.
                If lTransoms.Count <> 0 Then Return Nothing
                ' Only doors after the first record a left mull, so lDoorMulls(i - 1) is the mull
                ' to the left of door i.
                If lDoors.Count > 1 Then
                    If oWindow.LeftMull Is Nothing Then Return Nothing
                    Dim lmm As AMullADP = TryCast(oWindow.LeftMull.ADP, AMullADP)
                    If lmm Is Nothing Then Return Nothing
                    If Not lAllMulls.Contains(lmm) Then Return Nothing
                    lDoorMulls.Add(lmm)
                End If
            ElseIf trAdp IsNot Nothing Then
                lTransoms.Add(trAdp)
                If lTransoms.Count > 1 Then
                    If oWindow.LeftMull Is Nothing Then Return Nothing
                    Dim lmm As AMullADP = TryCast(oWindow.LeftMull.ADP, AMullADP)
                    If lmm Is Nothing Then Return Nothing
                    If Not lAllMulls.Contains(lmm) Then Return Nothing
                    lTransomMulls.Add(lmm)
                End If
            Else
                Return Nothing
            End If
        Next

        Dim sSkeleton As New EdsSystemSkeleton

        ' A system with both doors and transoms needs at least one horizontal mull to separate
        ' them; every horizontal mull in the windowset is collected here.
        If lDoors.Count <> 0 AndAlso lTransoms.Count <> 0 Then
            For Each mm As AMullADP In lAllMulls
                If mm.MullOrientation = WeltaRia.MullOrientations.Horizontal Then
                    sSkeleton.HorizontalMulls.Add(mm)
                End If
            Next
            If sSkeleton.HorizontalMulls.Count = 0 Then Return Nothing
        End If

        ' Groups doors into frames by mull type. An integral mull keeps the next door in the
        ' current frame, and any other mull becomes a between-frame mull and starts a new frame.
        ' Example: doors D1, D2, D3 with left mulls M1 (integral) and M2 (not integral) give frame
        ' 1 = {D1, D2 | M1}, between-frame mull M2, and frame 2 = {D3}.
        If lDoors.Count <> 0 Then
            Dim fsDoor As New EdsDoorFrameSkeleton
            sSkeleton.DoorFrames.Add(fsDoor)
            fsDoor.Doors.Add(lDoors.First())
            For iIndex As Integer = 1 To lDoors.Count - 1
                Dim mm As AMullADP = lDoorMulls(iIndex - 1)
                If mm.MullType = WeltaRia.MullTypes.Integral Then
                    fsDoor.Mulls.Add(mm)
                Else
                    sSkeleton.VerticalMullsBetweenDoorFrames.Add(mm)
                    fsDoor = New EdsDoorFrameSkeleton
                    sSkeleton.DoorFrames.Add(fsDoor)
                End If
                fsDoor.Doors.Add(lDoors(iIndex))
            Next
        End If

        ' Transoms are grouped exactly as the doors are, so VerticalMullsBetweenTransoms(i)
        ' separates transom frame i from frame i + 1.
        If lTransoms.Count <> 0 Then
            Dim fsTransom As New EdsTransomFrameSkeleton
            sSkeleton.TransomFrames.Add(fsTransom)
            fsTransom.Transoms.Add(lTransoms.First())
            For iIndex As Integer = 1 To lTransoms.Count - 1
                Dim mm As AMullADP = lTransomMulls(iIndex - 1)
                If mm.MullType = WeltaRia.MullTypes.Integral Then
                    fsTransom.Mulls.Add(mm)
                Else
                    sSkeleton.VerticalMullsBetweenTransoms.Add(mm)
                    fsTransom = New EdsTransomFrameSkeleton
                    sSkeleton.TransomFrames.Add(fsTransom)
                End If
                fsTransom.Transoms.Add(lTransoms(iIndex))
            Next
        End If

        Return sSkeleton
    End Function

#End Region

#Region " Sync TipToTip Settings "

    ''' <summary>
    ''' No tip-to-tip sync is reported until the system has a positive width and height. Otherwise
    ''' it asks the event handlers for current settings and reports a change when the type differs,
    ''' no offsets were stored yet, the counts differ, or the request holds a key and value pair not
    ''' found among the stored ones.
    ''' </summary>
    Private Function SyncTipToTipNeeded() As Boolean
        If Width <= 0 OrElse Height <= 0 Then Return False
        If syncTipToTipToAssigned Then Return True

        Dim e As New RequestTipToTipSettingsEventArgs(AssignedWindowset)
        RaiseEvent RequestTipToTipSettings(Me, e)

        If e.SelectedType <> mTipToTipType OrElse _
            mTipToTipOffsets Is Nothing OrElse _
            e.OffsetsByType.Count <> mTipToTipOffsets.Count OrElse _
            e.OffsetsByType.Except(mTipToTipOffsets).Any() Then
            syncTipToTip = e
            syncTipToTipToAssigned = True
            Return True
        End If
        ' Clearing the pending request here keeps SyncFromTipToTipSettings from applying a stale
        ' one later.
        syncTipToTip = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Logs the old and new type and offsets before overwriting them, then drops the pending
    ''' request so it is applied only once.
    ''' </summary>
    Private Sub SyncFromTipToTipSettings()
        If syncTipToTip Is Nothing Then Exit Sub

        AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "Measurement Type", mTipToTipType.ToString, syncTipToTip.SelectedType.ToString, "SyncFromTipToTipSettings"))
        AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "Tip To Tip Offsets", GetText(mTipToTipOffsets), GetText(syncTipToTip.OffsetsByType), "SyncFromTipToTipSettings"))

        mTipToTipType = syncTipToTip.SelectedType
        ' The request's dictionary is stored as is, so later edits to that object also show up in
        ' mTipToTipOffsets.
        mTipToTipOffsets = syncTipToTip.OffsetsByType
        syncTipToTip = Nothing
    End Sub

    ''' <summary>
    ''' Formats offsets for the log. Nothing gives an empty string and an empty dictionary gives
    ''' "{}". Otherwise each entry is written as "key: value; " and the final "; " is cut, so two
    ''' entries become "{A: x; B: y}".
    ''' </summary>
    Private Function GetText(ByVal offsetsByType As Dictionary(Of WeltaRia.TipToTipTypes, OffsetSettings)) As String
        If offsetsByType Is Nothing Then Return String.Empty
        If offsetsByType.Count = 0 Then Return "{}"

        Dim sb As New StringBuilder
        sb.Append("{")
        For Each k As KeyValuePair(Of WeltaRia.TipToTipTypes, OffsetSettings) In offsetsByType
            sb.AppendFormat("{0}: {1}; ", k.Key, k.Value)
        Next
        sb.Remove(sb.Length - 2, 2)
        sb.Append("}")
        Return sb.ToString
    End Function
#End Region

    ''' <summary>
    ''' A new array is built on each call, so callers cannot change the accepted set.
    ''' </summary>
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            Return New ExtendedShapes() {ExtendedShapes.Rectangle _
                                         , ExtendedShapes.ExtendedHalfRound _
                                         , ExtendedShapes.ExtendedEyebrow _
                                         , ExtendedShapes.Eyebrow _
                                         , ExtendedShapes.HalfRound _
                                         , ExtendedShapes.ExtendedEllipse _
                                         , ExtendedShapes.Ellipse}
        End Get
    End Property

    Public Overloads Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function

    ''' <summary>
    ''' The tip-to-tip calculation is requested only after a successful base sync and only when the
    ''' windowset has GrowSize set.
    ''' </summary>
    Public Overrides Function SyncToAssigned() As Boolean
        Dim bReturn As Boolean = MyBase.SyncToAssigned()
        If bReturn AndAlso Not AssignedWindowset Is Nothing AndAlso AssignedWindowset.GrowSize Then
            RaiseEvent CalculateTipToTip(Me, New System.EventArgs)
        End If
        Return bReturn
    End Function

    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As WeltaRia.Dimension)
        MyBase.FilterAssignedDimension(SourceDimension)
        Select Case SourceDimension.MeasurementKind
            ' These system-level measurements come from the layout, so they are locked against
            ' user edits.
            Case MeasurementTypes.System_Base_MeasurementType, MeasurementTypes.System_Calculated_Height, MeasurementTypes.System_Outside_Height, _
            MeasurementTypes.System_Outside_Width, MeasurementTypes.System_Transom_Height
                SourceDimension.Locked = True

            Case MeasurementTypes.System_TipToTipTypeSelection : SourceDimension.Visible = False

            Case MeasurementTypes.System_RecalculationDirection
                ' Only the recalculation-direction dimension with this backend name is hidden;
                ' others of that kind keep their visibility.
                If SourceDimension.BackendName.Equals("TipToTip Measurement Type", StringComparison.InvariantCultureIgnoreCase) Then SourceDimension.Visible = False

            Case Else
                'No override
        End Select
    End Sub

#Region " Recalculation "
    ''' <summary>
    ''' Lays out the children, then takes the system's size from their extents. Door frames go left
    ''' to right from StartX, StartY, each followed by the between-door mull of the same index. The
    ''' first horizontal mull goes at the first door frame's EndY, and transom frames follow from
    ''' there. Only the FromCurrent and FromChild directions are handled; any other direction
    ''' throws.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If HistoryEnabled Then
            AddPkLogEntry(CreatePkLogEntry(Me.GetType().Name.ToString(), RecalculationDirection.ToString(), "Recalculate"))
        End If

        Dim currentPoint As New PointD(StartX, StartY)

        Select Case RecalculationDirection
            Case RecalculationDirections.FromCurrent, RecalculationDirections.FromChild
                Dim frameAdp As EdsFrameAdp = Nothing
                Dim mullAdp As AAdvacnedDrawingParametric = Nothing

                For iIndex As Integer = 0 To DoorFrameAdps.Count - 1
                    frameAdp = DoorFrameAdps(iIndex)
                    frameAdp.StartX = currentPoint.X
                    frameAdp.StartY = currentPoint.Y
                    ' Each frame must be recalculated before its EndX is read, because that end
                    ' position becomes the start of the next element.
                    frameAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                    currentPoint.X = frameAdp.EndX
                    If VerticalMullsBetweenDoorFrames.Count > iIndex Then
                        mullAdp = VerticalMullsBetweenDoorFrames(iIndex)
                        mullAdp.StartX = currentPoint.X
                        mullAdp.StartY = currentPoint.Y
                        mullAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                        ' The next X comes from the mull's start plus its width; after the mull is
                        ' placed, the frame gets the mull's drawing settings.
                        currentPoint.X = mullAdp.StartX + mullAdp.Width
                        frameAdp.SetMullDrawingSettings(mullAdp, False)
                    End If
                Next

                ' X restarts at StartX, and Y moves to the first door frame's EndY, so the
                ' horizontal mull and the transoms start after the doors.
                currentPoint = New PointD(StartX, StartY)
                Dim firstDoorFrame As EdsFrameAdp = DoorFrameAdps.FirstOrDefault()
                If firstDoorFrame IsNot Nothing Then
                    currentPoint.Y = firstDoorFrame.EndY
                End If

                mullAdp = HorizontalMulls.FirstOrDefault()
                If mullAdp IsNot Nothing Then
                    mullAdp.StartX = currentPoint.X
                    mullAdp.StartY = currentPoint.Y
                    mullAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                    currentPoint.Y = mullAdp.EndY
                    If firstDoorFrame IsNot Nothing Then
                        firstDoorFrame.SetMullDrawingSettings(mullAdp, False)
                    End If
                End If

                ' Adds the widths of the between-transom mulls, of the transom frames' own mulls,
                ' and of every transom without MatchLower; the MatchLower transoms are only
                ' counted.
                Dim matchLowerCount As Integer = 0
                Dim fixedWidth As Double = VerticalMullsBetweenTransoms.Sum(Function(mm) mm.Width)
                For Each tfAdp As EdsFrameAdp In TransomFrameAdps
                    For Each trAdp As EdsTransomAdp In tfAdp.Units
                        If Not trAdp.MatchLower Then
                            fixedWidth += trAdp.Width
                        Else
                            matchLowerCount += 1
                        End If
                    Next
                    fixedWidth += tfAdp.Mulls.Sum(Function(mm) mm.Width)
                Next

                Dim doorMinPoint As New PointD(Double.MaxValue, Double.MaxValue)
                Dim doorMaxPoint As New PointD(Double.MinValue, Double.MinValue)
                For Each dfAdp As EdsFrameAdp In DoorFrameAdps
                    doorMinPoint.X = Math.Min(doorMinPoint.X, dfAdp.StartX)
                    doorMinPoint.Y = Math.Min(doorMinPoint.Y, dfAdp.StartY)
                    doorMaxPoint.X = Math.Max(doorMaxPoint.X, dfAdp.EndX)
                    doorMaxPoint.Y = Math.Max(doorMaxPoint.Y, dfAdp.EndY)
                Next

                ' The door span minus the fixed widths is shared equally among the match-lower
                ' transoms. Example: doors spanning 100 with fixed widths of 4 and 16 leave 80 for
                ' two match-lower transoms, so each gets 40. With no door frames the span comes
                ' out negative, so these widths are left unchanged.
                Dim availableWidth As Double = doorMaxPoint.X - doorMinPoint.X - fixedWidth
                If matchLowerCount > 0 AndAlso GeneralMath.GreaterThanOrEqualWithinTolerance(availableWidth, 0, 0.001) Then
                    For Each tfAdp As EdsFrameAdp In TransomFrameAdps
                        For Each trAdp As EdsTransomAdp In tfAdp.Units
                            If trAdp.MatchLower Then
                                trAdp.Width = availableWidth / matchLowerCount
                            End If
                        Next
                    Next
                End If

                ' Laid out like the door row; the transom widths set above take effect when each
                ' frame recalculates.
                For iIndex As Integer = 0 To TransomFrameAdps.Count - 1
                    frameAdp = TransomFrameAdps(iIndex)
                    frameAdp.StartX = currentPoint.X
                    frameAdp.StartY = currentPoint.Y
                    frameAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                    currentPoint.X = frameAdp.EndX
                    If VerticalMullsBetweenTransoms.Count > iIndex Then
                        mullAdp = VerticalMullsBetweenTransoms(iIndex)
                        mullAdp.StartX = currentPoint.X
                        mullAdp.StartY = currentPoint.Y
                        mullAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                        currentPoint.X = mullAdp.StartX + mullAdp.Width
                        frameAdp.SetMullDrawingSettings(mullAdp, False)
                    End If
                Next

            Case Else
                Throw New NotImplementedException()
        End Select

        Dim minPoint As New PointD(Double.MaxValue, Double.MaxValue)
        Dim maxPoint As New PointD(Double.MinValue, Double.MinValue)
        For Each dfAdp As EdsFrameAdp In DoorFrameAdps
            minPoint.X = Math.Min(minPoint.X, dfAdp.StartX)
            minPoint.Y = Math.Min(minPoint.Y, dfAdp.StartY)
            maxPoint.X = Math.Max(maxPoint.X, dfAdp.EndX)
            maxPoint.Y = Math.Max(maxPoint.Y, dfAdp.EndY)
        Next

        ' Records the doors' far corner before transoms widen the box; the alignment check below
        ' compares the last transom's EndX with its X.
        Dim doorEndPoint As New PointD(maxPoint)

        For Each tfAdp As EdsFrameAdp In TransomFrameAdps
            minPoint.X = Math.Min(minPoint.X, tfAdp.StartX)
            minPoint.Y = Math.Min(minPoint.Y, tfAdp.StartY)
            maxPoint.X = Math.Max(maxPoint.X, tfAdp.EndX)
            maxPoint.Y = Math.Max(maxPoint.Y, tfAdp.EndY)
        Next

        Width = maxPoint.X - minPoint.X
        Height = maxPoint.Y - minPoint.Y

        ' For arched shapes, the system's short side is the first transom frame's offset from
        ' StartY plus that frame's short side, and its radii are copied from that frame. All of
        ' this is assigned before the base recalculation is called.
        If TransomFrameAdps.Count <> 0 AndAlso Shape <> ExtendedShapes.Rectangle Then
            Dim transomOffset As Double = TransomFrameAdps(0).StartY - StartY
            ShortSide = transomOffset + TransomFrameAdps(0).ShortSide
            Radius = TransomFrameAdps(0).Radius
            MinorRadius = TransomFrameAdps(0).MinorRadius
            MajorRadius = TransomFrameAdps(0).MajorRadius
        End If

        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        Dim lastTransomFrame As EdsFrameAdp = TransomFrameAdps.LastOrDefault()
        ' A warning is added to the last transom unit when the transom row's right edge is not
        ' within 0.001 of the doors' right edge.
        If lastTransomFrame IsNot Nothing AndAlso DoorFrameAdps IsNot Nothing AndAlso DoorFrameAdps.Count > 0 AndAlso lastTransomFrame.Units.Count > 0 AndAlso Not GeneralMath.EqualWithinTolerance(lastTransomFrame.EndX, doorEndPoint.X, 0.001) Then
            lastTransomFrame.Units.Last().AddLimitation(4101, "Transom does not align.", WeltaRia.LimitationLevels.Warning, lastTransomFrame.Units.Last().AssignedWindow, WeltaRia.LimitationTypes.General)
        End If

        RecalculateAdorners()

        ' The windowset sync runs last, after sizes, limitations and adorners are up to date.
        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Function IsValidToRecalculate() As Boolean
        ' At least one door or transom frame is needed in addition to the base checks.
        If Not MyBase.IsValidToRecalculate() OrElse (DoorFrameAdps.Count <= 0 AndAlso TransomFrameAdps.Count <= 0) Then
            Return False
        End If
        Return True
    End Function
#End Region

#Region " Drawing and Cloning "
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim alLayers As ArrayList = MyBase.DrawMeLayers(oALLayers)

        ' Children are found through GetChildADPs without recursion; each child draws its own
        ' descendants.
        If DrawChildrenParametrics Then
            For Each childAdp As AAdvacnedDrawingParametric In GetChildADPs(False)
                alLayers.AddRange(childAdp.DrawMeLayers(oALLayers))
            Next
        End If

        If Not DrawParametric Then
            alLayers.AddRange(DrawAdorners())
        End If

        Return alLayers
    End Function

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New EdsSystemAdp()
    End Function

    ''' <summary>
    ''' Deep-copies a source EdsSystemAdp: each mull and frame is cloned and reparented to this
    ''' object, and each adorner is cloned against this object, replacing the adorners made by the
    ''' constructor. A source of another type gets only the base copy.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)

        Dim sourceSystem As EdsSystemAdp = TryCast(SourceObject, EdsSystemAdp)
        If sourceSystem IsNot Nothing Then
            HorizontalMulls.Clear()
            For Each mm As AMullADP In sourceSystem.HorizontalMulls
                HorizontalMulls.Add(CType(mm.Clone(), AMullADP))
                HorizontalMulls.Last().ParentADP = Me
            Next

            VerticalMullsBetweenDoorFrames.Clear()
            For Each mm As AMullADP In sourceSystem.VerticalMullsBetweenDoorFrames
                VerticalMullsBetweenDoorFrames.Add(CType(mm.Clone(), AMullADP))
                VerticalMullsBetweenDoorFrames.Last().ParentADP = Me
            Next

            VerticalMullsBetweenTransoms.Clear()
            For Each mm As AMullADP In sourceSystem.VerticalMullsBetweenTransoms
                VerticalMullsBetweenTransoms.Add(CType(mm.Clone(), AMullADP))
                VerticalMullsBetweenTransoms.Last().ParentADP = Me
            Next

            DoorFrameAdps.Clear()
            For Each fAdp As EdsFrameAdp In sourceSystem.DoorFrameAdps
                DoorFrameAdps.Add(CType(fAdp.Clone(), EdsFrameAdp))
                DoorFrameAdps.Last().ParentADP = Me
            Next

            TransomFrameAdps.Clear()
            For Each fAdp As EdsFrameAdp In sourceSystem.TransomFrameAdps
                TransomFrameAdps.Add(CType(fAdp.Clone(), EdsFrameAdp))
                TransomFrameAdps.Last().ParentADP = Me
            Next

            Adorners.Clear()
            For Each kvAdorner As KeyValuePair(Of String, AADPAdorner) In sourceSystem.Adorners
                Adorners.Add(kvAdorner.Key, CType(kvAdorner.Value.Clone(Me), AADPAdorner))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Children are returned after the base children in this order: door frames, transom frames,
    ''' between-door mulls, between-transom mulls, horizontal mulls. When searching recursively,
    ''' each child's own children follow it directly.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal searchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim childAdps As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(searchRecursively))

        For Each childAdp As AAdvacnedDrawingParametric In DoorFrameAdps
            childAdps.Add(childAdp)
            If searchRecursively Then
                childAdps.AddRange(childAdp.GetChildADPs(searchRecursively))
            End If
        Next

        For Each childAdp As AAdvacnedDrawingParametric In TransomFrameAdps
            childAdps.Add(childAdp)
            If searchRecursively Then
                childAdps.AddRange(childAdp.GetChildADPs(searchRecursively))
            End If
        Next

        For Each childAdp As AAdvacnedDrawingParametric In VerticalMullsBetweenDoorFrames
            childAdps.Add(childAdp)
            If searchRecursively Then
                childAdps.AddRange(childAdp.GetChildADPs(searchRecursively))
            End If
        Next

        For Each childAdp As AAdvacnedDrawingParametric In VerticalMullsBetweenTransoms
            childAdps.Add(childAdp)
            If searchRecursively Then
                childAdps.AddRange(childAdp.GetChildADPs(searchRecursively))
            End If
        Next

        For Each childAdp As AAdvacnedDrawingParametric In HorizontalMulls
            childAdps.Add(childAdp)
            If searchRecursively Then
                childAdps.AddRange(childAdp.GetChildADPs(searchRecursively))
            End If
        Next

        Return childAdps.ToArray()
    End Function
#End Region

#Region " Shared Helpers "
    ''' <summary>
    ''' Maps a product type to its number of door slabs; a sidelite counts as one, and any type not
    ''' listed gives 0.
    ''' </summary>
    Public Shared Function GetSlabCount(ByVal productType As WeltaRia.ProductTypes) As Integer
        Select Case productType
            Case WeltaRia.ProductTypes.EntryDoor_Single, WeltaRia.ProductTypes.EntryDoor_Sidelite
                Return 1
            Case WeltaRia.ProductTypes.EntryDoor_Double
                Return 2
            Case WeltaRia.ProductTypes.EntryDoor_Triple
                Return 3
            Case WeltaRia.ProductTypes.EntryDoor_Quad
                Return 4
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Collects the IDs of windows on all four sides of the mull; Union drops duplicates. It then
    ''' returns the first windowset in the group that has an EdsSystemAdp and holds any of those
    ''' windows, or Nothing when none does.
    ''' </summary>
    Public Shared Function GetSystemForMull(ByVal sourceMull As WeltaRia.Mull, ByVal wg As WeltaRia.AWindowGroup) As EdsSystemAdp
        Dim adjacentIds As IEnumerable(Of Guid) = sourceMull.RightWindows.Select(Function(w) w.ID) _
            .Union(sourceMull.LeftWindows.Select(Function(w) w.ID)) _
            .Union(sourceMull.TopWindows.Select(Function(w) w.ID)) _
            .Union(sourceMull.BottomWindows.Select(Function(w) w.ID))

        Dim systemAdp As EdsSystemAdp = Nothing
        For Each ws As WeltaRia.AWindowset In wg.WindowSets
            systemAdp = TryCast(ws.ADP, EdsSystemAdp)
            If systemAdp IsNot Nothing Then
                For Each oWindow As WeltaRia.AWindow In ws.Windows
                    If adjacentIds.Contains(oWindow.ID) Then
                        Return systemAdp
                    End If
                Next
            End If
        Next

        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Used only while building and comparing child layouts; these skeletons hold references to the
    ''' existing ADPs and never copies of them.
    ''' </summary>
    Private Class EdsSystemSkeleton
        Public DoorFrames As New List(Of EdsDoorFrameSkeleton)
        Public TransomFrames As New List(Of EdsTransomFrameSkeleton)
        Public VerticalMullsBetweenDoorFrames As New List(Of AMullADP)
        Public VerticalMullsBetweenTransoms As New List(Of AMullADP)
        Public HorizontalMulls As New List(Of AMullADP)
    End Class
    Private Class EdsDoorFrameSkeleton
        Public Doors As New List(Of EdsDoorAdp)
        Public Mulls As New List(Of AMullADP)
    End Class
    Private Class EdsTransomFrameSkeleton
        Public Transoms As New List(Of EdsTransomAdp)
        Public Mulls As New List(Of AMullADP)
    End Class

    ''' <summary>
    ''' Carries the windowset the request is about, along with the type and offsets that handlers
    ''' fill in.
    ''' </summary>
    Public Class RequestTipToTipSettingsEventArgs
        Inherits System.EventArgs

        Public Property SourceWindowset() As AWindowset
        Public Property OffsetsByType() As Dictionary(Of WeltaRia.TipToTipTypes, OffsetSettings)
        Public Property SelectedType() As WeltaRia.TipToTipTypes

        Public Sub New(ByVal sourceWindowset As AWindowset)
            Me.SourceWindowset = sourceWindowset
            Me.OffsetsByType = New Dictionary(Of WeltaRia.TipToTipTypes, OffsetSettings)
            If sourceWindowset IsNot Nothing Then
                ' The type starts as the windowset's current type, or as TipToTip_ProductAdp when
                ' there is no windowset, so handlers that leave SelectedType alone keep that
                ' value.
                Me.SelectedType = SharedLibrary.GetTipToTipType(sourceWindowset)
            Else
                Me.SelectedType = WeltaRia.TipToTipTypes.TipToTip_ProductAdp
            End If
        End Sub
    End Class
End Class

#End Region
