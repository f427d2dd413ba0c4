' Keeps a window group's parametric drawing managers and the group's own dimensions and fields in
' step, in both directions. Each manager registers in ResetPropertyBindings which of its
' properties map to a named group dimension or to another group field. The SyncTo methods write
' manager state into those targets, the SyncFrom methods read it back, and the IsSyncRequired
' methods report whether the two sides differ. The group manager also gathers the windowset and
' mull parametrics into its raw list. It keeps a set of keyed wrapper parametrics whose shapes are
' offsets of the group shape, and one chosen wrapper can drive the group's size. The grid manager
' sizes rows evenly over windowsets and mulls, and the wrapped manager creates a group manager as
' its child.
Imports WeltaRia
Imports System.Collections.Generic

''' <summary>
''' Group manager for a window group that adds wrapper parametrics around the group shape and
''' translates between its sizing manager's row and column methods and the group's sizing answers.
''' </summary>
Public Class WindowGroupADPGroupManager : Inherits AADPGroupManager


    ''' <summary>
    ''' Wrapper parametrics by key, with the entry under TargetWrapperADPKey as the chosen wrapper.
    ''' When that key has no entry, the wrapper width and height syncs do nothing and every wrapper
    ''' is treated as a non-target during recalculation.
    ''' </summary>
    Private oWrapperADPs As New Dictionary(Of String, AAdvacnedDrawingParametric)
    ''' <summary>
    ''' Returns the live dictionary itself, so callers add and remove wrappers on it directly.
    ''' </summary>
    Public ReadOnly Property WrapperADPs() As Dictionary(Of String, AAdvacnedDrawingParametric)
        Get
            Return oWrapperADPs
        End Get
    End Property

    Private bSizeByWrapper As Boolean = False
    ''' <summary>
    ''' When True and the target wrapper exists, recalculation sizes the group from the wrapper's
    ''' offset shape instead of sizing the wrapper from the group. Its value is derived from the
    ''' 'TipToTip Measurement Type' answer in SyncFromAssignedOther.
    ''' </summary>
    Public Property SizeByWrapper As Boolean
        Get
            Return bSizeByWrapper
        End Get
        Set(value As Boolean)
            ' Change notification fires only on an actual change, so assigning the same value
            ' twice raises it once.
            If bSizeByWrapper <> value Then
                bSizeByWrapper = value
                OnPropertyChanged("SizeByWrapper")
            End If
        End Set
    End Property

    Private oTargetWrapperADPKey As String = String.Empty
    ''' <summary>
    ''' Key of the chosen wrapper. It is bound to the same 'TipToTip Measurement Type' dimension
    ''' that SizeByWrapper reads, and that dimension's answer backend names are matched against
    ''' WrapperADPs keys.
    ''' </summary>
    Public Property TargetWrapperADPKey As String
        Get
            Return oTargetWrapperADPKey
        End Get
        Set(value As String)


            ' String.Equals compares case-sensitively, so keys that differ only in case count as a
            ' change.
            If Not String.Equals(oTargetWrapperADPKey, value) Then
                oTargetWrapperADPKey = value
                OnPropertyChanged("TargetWrapperADPKey")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Registers bindings only for window-group assignments. A named dimension missing from the
    ''' group leaves its property without a dimension binding instead of failing. The wrapper width
    ''' and height bindings always act on whichever wrapper is targeted at sync time.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        'handle propertytodimensions here 
        Dim foundDim As Dimension
        Select Case MyBase.AssignedType
            Case ADPAssignedItemTypes.WindowGroup

                foundDim = AssignedWindowGroup.Dimensions("Manage Sizing")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("ManageSizing", foundDim)

                foundDim = AssignedWindowGroup.Dimensions("Sizing Method")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("SizingMethod", foundDim)

                foundDim = AssignedWindowGroup.Dimensions("TipToTip Width")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("WrapperWidth", foundDim)

                foundDim = AssignedWindowGroup.Dimensions("TipToTip Height")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("WrapperHeight", foundDim)

                foundDim = AssignedWindowGroup.Dimensions("TipToTip Measurement Type")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("TargetWrapperADPKey", foundDim)

                'handle propertytoOther here 
                Me.PropertyToOther.Add("SizeByWrapper", Nothing)
                Me.PropertyToOther.Add("RawADPs", Nothing)
                Me.PropertyToOther.Add("SizingManager", Nothing)
                ' The GrowSize value is captured when binding. The overrides in this class read
                ' AssignedWindowGroup.GrowSize live instead of using this stored object.
                Me.PropertyToOther.Add("SizingMethod", AssignedWindowGroup.GrowSize)
                Me.PropertyToOther.Add("StartYCalculationsPKManaged", Nothing)

        End Select
    End Sub
    ''' <summary>
    ''' Writes manager state into the bound dimension after the base class has handled its own
    ''' names. Answers are looked up by backend name, and the current answer stays unchanged if the
    ''' dimension has no such answer.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)
        Dim targetAnswer As Answer
        Select Case PropertyName
            Case "ManageSizing"
                If Me.ManageSizing Then
                    targetAnswer = TargetDimension.Answers("Yes")
                    If targetAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = targetAnswer
                Else
                    targetAnswer = TargetDimension.Answers("No")
                    If targetAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = targetAnswer
                End If
            Case "SizingMethod"
                targetAnswer = Nothing

                'Convert from Groupmanager settings to AssignedWindowGroup settings.
                If Me.SizingManager IsNot Nothing Then

                    ' Equal row and column methods map to a single answer; when they differ, the
                    ' row method alone picks one of the mixed answers. Example: rows KeepSize and
                    ' columns GrowSize give 'Grow Width / Keep Height', the same pairing
                    ' SyncFromAssignedDimension sets for that answer.
                    If Me.SizingManager.RowSizingMethod = Me.SizingManager.ColumnSizingMethod Then
                        Select Case Me.SizingManager.RowSizingMethod
                            Case ADPGridSizingMethods.KeepSize
                                targetAnswer = TargetDimension.Answers("Keep Size")

                            Case ADPGridSizingMethods.GrowSize
                                targetAnswer = TargetDimension.Answers("Grow As Needed")

                        End Select

                    Else
                        Select Case Me.SizingManager.RowSizingMethod
                            Case ADPGridSizingMethods.KeepSize
                                targetAnswer = TargetDimension.Answers("Grow Width / Keep Height")

                            Case ADPGridSizingMethods.GrowSize
                                targetAnswer = TargetDimension.Answers("Keep Width / Grow Height")

                        End Select
                    End If

                Else
                    ' Without a sizing manager the dimension is set to 'Grow As Needed'.
                    targetAnswer = TargetDimension.Answers("Grow As Needed")

                End If
                If targetAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = targetAnswer
            Case "TargetWrapperADPKey"
                ' The key is used directly as the answer's backend name; a key with no matching
                ' answer leaves the current answer as it was.
                targetAnswer = TargetDimension.Answers(TargetWrapperADPKey)
                If targetAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = targetAnswer
            Case "WrapperWidth"
                ' Written only when the target wrapper exists; CSng narrows the wrapper width to
                ' Single before storing it.
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then TargetDimension.Value = CSng(WrapperADPs(TargetWrapperADPKey).Width)
            Case "WrapperHeight"
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then TargetDimension.Value = CSng(WrapperADPs(TargetWrapperADPKey).Height)
        End Select
    End Sub
    ''' <summary>
    ''' Pushes non-dimension state. The sizing manager syncs itself, the group sizing method becomes
    ''' the group's GrowSize flag, and the Y-calculation flag follows ManageSizing.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName

            Case "SizingManager"
                If SizingManager IsNot Nothing Then SizingManager.SyncToAssigned()

            Case "SizingMethod"
                ' Sizing method values other than KeepSize and GrowSize leave GrowSize untouched.
                Select Case SizingMethod
                    Case ADPGroupSizingMethods.KeepSize
                        Me.AssignedWindowGroup.GrowSize = False
                    Case ADPGroupSizingMethods.GrowSize
                        Me.AssignedWindowGroup.GrowSize = True
                End Select

            Case "StartYCalculationsPKManaged"
                AssignedWindowGroup.StartYCalculationsPKManaged = ManageSizing
        End Select
    End Sub

    ''' <summary>
    ''' Reads dimension answers back into the manager, the reverse of SyncToAssignedDimension. An
    ''' unrecognised backend name, a missing current answer or a missing sizing manager leaves the
    ''' manager unchanged.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)
        Select Case PropertyName
            Case "ManageSizing"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    Select Case TargetDimension.CurrentAnswer.BackendName
                        Case "Yes"
                            ManageSizing = True
                        Case "No"
                            ManageSizing = False
                    End Select
                End If

            Case "SizingMethod"

                If TargetDimension.CurrentAnswer IsNot Nothing Then

                    If Me.SizingManager IsNot Nothing Then

                        Select Case TargetDimension.CurrentAnswer.BackendName

                            Case "Keep Size"
                                Me.SizingManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                                Me.SizingManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize

                            Case "Grow Width / Keep Height"
                                Me.SizingManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                                Me.SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize

                            Case "Keep Width / Grow Height"
                                Me.SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                                Me.SizingManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize

                            Case "Grow As Needed"
                                Me.SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                                Me.SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize

                        End Select
                    End If
                End If

            Case "TargetWrapperADPKey"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    ' An answer naming a wrapper that is not in WrapperADPs is ignored, so this
                    ' case only sets TargetWrapperADPKey to an existing key.
                    If WrapperADPs.ContainsKey(TargetDimension.CurrentAnswer.BackendName) Then
                        TargetWrapperADPKey = TargetDimension.CurrentAnswer.BackendName
                    End If
                End If

            Case "WrapperWidth"
                ' Uses the key as it stands when this case runs, so the width lands on whichever
                ' wrapper is targeted at that moment.
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then WrapperADPs(TargetWrapperADPKey).Width = TargetDimension.Value

            Case "WrapperHeight"
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then WrapperADPs(TargetWrapperADPKey).Height = TargetDimension.Value

        End Select
    End Sub
    ''' <summary>
    ''' Reads non-dimension state back. The raw parametric list is rebuilt from the group, and
    ''' SizeByWrapper is derived from the tip-to-tip measurement answer.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)

        Select Case PropertyName

            Case "SizingManager"
                If SizingManager IsNot Nothing Then SizingManager.SyncFromAssigned()

            Case "SizingMethod"
                'Nothing to do here Because changes to the Sizing method must be converted so that the Groups Grow Size Property aligns 

            Case "RawADPs"
                ' Rebuilds the raw list from scratch, with windowset parametrics first and mull
                ' parametrics after. This is the same order IsSyncRequiredForOther checks by
                ' index.
                Me.RawADPs.Clear()

                Dim msADP As AAdvacnedDrawingParametric

                For Each msADP In GetWindowsetADPs()
                    'We do not need to resync this since we are just binding to the objects anyway.
                    AddADP(msADP, False)
                Next

                For Each msADP In GetMullADPs()
                    'We do not need to resync this since we are just binding to the objects anyway.
                    AddADP(msADP, False)
                Next

                ' Called only after both loops, so the reset sees the complete raw list.
                ResetSizingManager()
            Case "SizeByWrapper"

                ' Any measurement answer other than 'Frame Size' turns wrapper sizing on. With no
                ' such dimension or no current answer, the flag keeps its value. Example: an
                ' answer whose backend name matches a WrapperADPs key sets SizeByWrapper to True.
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    Dim foundDim As Dimension = AssignedWindowGroup.Dimensions("TipToTip Measurement Type")
                    If foundDim IsNot Nothing AndAlso foundDim.CurrentAnswer IsNot Nothing Then
                        If foundDim.CurrentAnswer.BackendName <> "Frame Size" Then
                            SizeByWrapper = True
                        Else
                            SizeByWrapper = False
                        End If
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Returns True as soon as the base check or the named property's comparison finds a mismatch,
    ''' otherwise False. Each case mirrors its SyncToAssignedDimension counterpart, but with no
    ''' current answer, no sizing manager or no target wrapper it reports no sync needed.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        If MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension) Then Return True

        Select Case PropertyName
            Case "ManageSizing"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    ' 'Yes' with ManageSizing False, or 'No' with it True, is a mismatch; any
                    ' other answer name is not.
                    If TargetDimension.CurrentAnswer.BackendName = "Yes" And Me.ManageSizing = False Then
                        Return True
                    ElseIf TargetDimension.CurrentAnswer.BackendName = "No" And Me.ManageSizing = True Then
                        Return True
                    End If
                End If

            Case "SizingMethod"
                If TargetDimension.CurrentAnswer IsNot Nothing Then

                    'Convert from Groupmanager settings to AssignedWindowGroup settings.
                    If Me.SizingManager IsNot Nothing Then

                        ' Example: rows and columns both GrowSize while the answer is 'Keep Size'
                        ' returns True, since the expected answer is 'Grow As Needed'.
                        If Me.SizingManager.RowSizingMethod = Me.SizingManager.ColumnSizingMethod Then
                            Select Case Me.SizingManager.RowSizingMethod
                                Case ADPGridSizingMethods.KeepSize
                                    If TargetDimension.CurrentAnswer.BackendName <> "Keep Size" Then Return True

                                Case ADPGridSizingMethods.GrowSize
                                    If TargetDimension.CurrentAnswer.BackendName <> "Grow As Needed" Then Return True

                            End Select

                        Else
                            Select Case Me.SizingManager.RowSizingMethod
                                Case ADPGridSizingMethods.KeepSize
                                    If TargetDimension.CurrentAnswer.BackendName <> "Grow Width / Keep Height" Then Return True

                                Case ADPGridSizingMethods.GrowSize
                                    If TargetDimension.CurrentAnswer.BackendName <> "Keep Width / Grow Height" Then Return True

                            End Select
                        End If
                    End If
                End If

            Case "TargetWrapperADPKey"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    ' A sync is needed only when the answer names an existing wrapper other than
                    ' the current key. This matches SyncFromAssignedDimension, which ignores
                    ' answers naming no wrapper.
                    If WrapperADPs.ContainsKey(TargetDimension.CurrentAnswer.BackendName) AndAlso TargetWrapperADPKey <> TargetDimension.CurrentAnswer.BackendName Then Return True
                End If

            Case "WrapperWidth"
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
                    ' Differences of 0.001 or less count as equal. Example: a wrapper width of 36
                    ' against a dimension of 36.0005 needs no sync, while against 36.002 it does.
                    If Math.Abs(WrapperADPs(TargetWrapperADPKey).Width - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                End If

            Case "WrapperHeight"
                If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
                    If Math.Abs(WrapperADPs(TargetWrapperADPKey).Height - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                End If

        End Select

        Return False

    End Function
    ''' <summary>
    ''' Compares non-dimension state with the group, returning True on the first mismatch found by
    ''' the base class or by the named property's case.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True

        Select Case PropertyName

            Case "SizingManager"
                If SizingManager IsNot Nothing Then
                    If SizingManager.IsSyncRequiredForOthers Then Return True
                End If
            Case "SizingMethod"
                ' The live GrowSize flag decides the expected group method: True needs GrowSize
                ' and False needs KeepSize.
                If AssignedWindowGroup.GrowSize Then
                    If Me.SizingMethod <> ADPGroupSizingMethods.GrowSize Then Return True
                Else
                    If Me.SizingMethod <> ADPGroupSizingMethods.KeepSize Then Return True
                End If

            Case "RawADPs"
                Dim aWindowsetADPs As List(Of AAdvacnedDrawingParametric) = GetWindowsetADPs()
                Dim mulladps As List(Of AAdvacnedDrawingParametric) = GetMullADPs()
                Dim ADPTestIndex As Integer

                ' Counts are compared first, then references position by position with IsNot. The
                ' same parametrics in another order, or an equal but different object, still
                ' require a resync. Example: two windowsets and one mull give three entries, and
                ' RawADPs(2) must be the mull's own parametric.
                If RawADPs.Count <> (mulladps.Count + aWindowsetADPs.Count) Then Return True

                ADPTestIndex = 0
                For I As Integer = 0 To aWindowsetADPs.Count - 1
                    If RawADPs(ADPTestIndex) IsNot aWindowsetADPs(I) Then Return True
                    ADPTestIndex = ADPTestIndex + 1
                Next

                For I As Integer = 0 To mulladps.Count - 1
                    If RawADPs(ADPTestIndex) IsNot mulladps(I) Then Return True
                    ADPTestIndex = ADPTestIndex + 1
                Next

            Case "StartYCalculationsPKManaged"
                ' The group's flag must equal ManageSizing exactly.
                If ManageSizing Then
                    If AssignedWindowGroup.StartYCalculationsPKManaged = False Then Return True
                Else
                    If AssignedWindowGroup.StartYCalculationsPKManaged = True Then Return True
                End If

            Case "SizeByWrapper"
                If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    Dim foundDim As Dimension = AssignedWindowGroup.Dimensions("TipToTip Measurement Type")
                    If foundDim IsNot Nothing AndAlso foundDim.CurrentAnswer IsNot Nothing Then
                        ' Mirrors SyncFromAssignedOther: False is expected only for 'Frame Size',
                        ' and True for any other answer.
                        If SizeByWrapper = False And foundDim.CurrentAnswer.BackendName <> "Frame Size" Then Return True
                        If SizeByWrapper = True And foundDim.CurrentAnswer.BackendName = "Frame Size" Then Return True

                    End If
                End If


        End Select

        Return False

    End Function


    ''' <summary>
    ''' Returns, in windowset order, each windowset parametric that is an
    ''' AAdvacnedDrawingParametric. Any other windowset is skipped, so the list can be shorter than
    ''' the windowset count used as its initial capacity.
    ''' </summary>
    Private Function GetWindowsetADPs() As List(Of AAdvacnedDrawingParametric)

        Dim ReturnADPs As New List(Of AAdvacnedDrawingParametric)(Me.AssignedWindowGroup.WindowSets.Count)
        Dim tempADP As AAdvacnedDrawingParametric
        For Each ws As AWindowset In Me.AssignedWindowGroup.WindowSets
            tempADP = TryCast(ws.ADP, AAdvacnedDrawingParametric)
            If tempADP IsNot Nothing Then ReturnADPs.Add(tempADP)
        Next
        Return ReturnADPs

    End Function

    ''' <summary>
    ''' Collects mull parametrics that no windowset already covers. An unsegmented mull is included
    ''' only when no windowset lists it among its own mulls. A segmented mull contributes, instead
    ''' of itself, each segment whose BoundingADP is Nothing. Example: a segmented mull with three
    ''' segments, two of them bounded, adds one segment.
    ''' </summary>
    Private Function GetMullADPs() As List(Of AAdvacnedDrawingParametric)

        Dim ReturnADPs As New List(Of AAdvacnedDrawingParametric)(Me.AssignedWindowGroup.mulls.Count)
        Dim tempADP As AAdvacnedDrawingParametric
        Dim lADP As ASegmentedMullADP
        Dim lmSegment As AMullSegmentADP

        For Each lm As Mull In Me.AssignedWindowGroup.mulls
            tempADP = TryCast(lm.ADP, AAdvacnedDrawingParametric)
            If tempADP IsNot Nothing Then

                lADP = TryCast(tempADP, ASegmentedMullADP)
                If lADP Is Nothing Then
                    'This mull is not segmented:

                    'check this mull against all of the windowsets to see if a windowset contains this mull
                    Dim reallyAdd As Boolean = True
                    For Each ws As AWindowset In Me.AssignedWindowGroup.WindowSets
                        ' The first windowset found holding this mull ends the search and excludes
                        ' the mull.
                        If ws.mulls.Contains(lm) Then
                            reallyAdd = False
                            Exit For
                        End If
                    Next
                    If reallyAdd Then
                        ReturnADPs.Add(tempADP)
                    End If

                Else
                    'This mull is segmented check the segments for us and return those
                    For Each lmSegment In lADP.GetSegments
                        If lmSegment.BoundingADP Is Nothing Then
                            ReturnADPs.Add(lmSegment)
                        End If
                    Next
                End If

            End If

        Next

        Return ReturnADPs

    End Function

    ''' <summary>
    ''' With a target wrapper and SizeByWrapper set, the target is recalculated and the group takes
    ''' its offset shape before the base recalculation runs. Afterwards every other wrapper is
    ''' regenerated from the group shape through its inverse offset, and the target is too when
    ''' SizeByWrapper is off. The notifications are raised last, once all wrapper shapes are final.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'Handle Wrapper scenario
        If Me.WrapperADPs.ContainsKey(Me.TargetWrapperADPKey) AndAlso Me.SizeByWrapper Then
            ' Recalculating first makes the offset shape come from the wrapper's current state.
            Me.WrapperADPs(Me.TargetWrapperADPKey).Recalculate()
            'Make sure to force copy from settings here to accomplish the wrapper sizing portion.
            Me.SimpleCopyFromExisting(Me.WrapperADPs(Me.TargetWrapperADPKey).GenerateOffsetShape(Me.WrapperADPs(Me.TargetWrapperADPKey).AssignedOffsetSettings))
        End If

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        For Each wadp As AAdvacnedDrawingParametric In Me.WrapperADPs.Values
            ' When the target key has no entry, the first test is True and every wrapper is
            ' regenerated from the group. Otherwise only non-target wrappers are, because under
            ' SizeByWrapper the target is the source of the group shape.
            If Not Me.WrapperADPs.ContainsKey(Me.TargetWrapperADPKey) OrElse wadp IsNot Me.WrapperADPs(Me.TargetWrapperADPKey) Then

                wadp.SimpleCopyFromExisting(Me.GenerateOffsetShape(wadp.AssignedOffsetSettings.GenerateInverseOffsetSettings))
            End If
        Next

        ' With wrapper sizing off, the target follows the group in the same way as the other
        ' wrappers.
        If Me.WrapperADPs.ContainsKey(Me.TargetWrapperADPKey) AndAlso Not Me.SizeByWrapper Then
            Me.WrapperADPs(Me.TargetWrapperADPKey).SimpleCopyFromExisting(Me.GenerateOffsetShape(Me.WrapperADPs(Me.TargetWrapperADPKey).AssignedOffsetSettings.GenerateInverseOffsetSettings))
        End If

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' The sync-to-window request fires only while syncing is enabled; OnRecalculated is called
        ' regardless.
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub
    ''' <summary>
    ''' Returns a new list with the base layers followed by each wrapper's layers in dictionary
    ''' enumeration order; oALLayers is passed by reference to every call.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim retList As New System.Collections.ArrayList(MyBase.DrawMeLayers(oALLayers))
        For Each wadp As AAdvacnedDrawingParametric In Me.WrapperADPs.Values
            retList.AddRange(wadp.DrawMeLayers(oALLayers))
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Requires both the base check and a valid shape.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate Then Return False
        If IsShapeValidToRecalculate Then Return True
        Return False

    End Function

End Class

''' <summary>
''' Grid manager for a window group that keeps the grid's sizing method in step with the group's
''' GrowSize flag and keeps one evenly sized row per windowset and mull.
''' </summary>
Public Class WindowGroupGridManager : Inherits AADPGridManager

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        'handle PropertyToOther here 
        Select Case MyBase.AssignedType
            Case ADPAssignedItemTypes.WindowGroup
                ' The sync methods below read the group directly for RowCount and count windowsets
                ' plus mulls.
                MyBase.PropertyToOther.Add("SizingMethod", AssignedWindowGroup.GrowSize)
                MyBase.PropertyToOther.Add("RowCount", AssignedWindowGroup.WindowSets.Count)
        End Select
    End Sub
    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)

        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName

            ' KeepSize clears GrowSize and GrowSize sets it; other grid methods leave it alone.
            Case "SizingMethod"
                Select Case SizingMethod
                    Case ADPGridSizingMethods.KeepSize
                        Me.AssignedWindowGroup.GrowSize = False
                    Case ADPGridSizingMethods.GrowSize
                        Me.AssignedWindowGroup.GrowSize = True
                End Select
        End Select

    End Sub

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName

            Case "SizingMethod"
                If Me.AssignedWindowGroup.GrowSize = True Then
                    Me.SizingMethod = ADPGridSizingMethods.GrowSize
                Else
                    Me.SizingMethod = ADPGridSizingMethods.KeepSize
                End If

            Case "RowCount"
                ' Counts every mull, not the filtered set GetMullADPs builds in the group manager.
                ' Each row then gets an equal share; VB '/' is floating-point division, so 3
                ' windowsets and 2 mulls give 5 rows of 0.2 each.
                Me.RowCount = Me.AssignedWindowGroup.WindowSets.Count + Me.AssignedWindowGroup.mulls.Count

                For Each row As ADPGridManagerRow In Me.RowDefinitions
                    row.SizingMethod = ADPGridManagerRowSizingMethods.Percentage
                    row.Value = CDbl(1 / Me.RowCount)
                Next
        End Select

    End Sub


    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean

        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True

        Select Case PropertyName
            Case "SizingMethod"
                If Me.AssignedWindowGroup.GrowSize Then
                    If Me.SizingMethod <> ADPGridSizingMethods.GrowSize Then Return True
                Else
                    If Me.SizingMethod <> ADPGridSizingMethods.KeepSize Then Return True
                End If

            Case "RowCount"
                ' Only the count is compared, so rows whose percentages were changed after a sync
                ' do not by themselves require one.
                If Me.AssignedWindowGroup.WindowSets.Count + Me.AssignedWindowGroup.mulls.Count <> Me.RowCount Then Return True

        End Select

        Return False

    End Function


End Class

''' <summary>
''' Parametric that owns a window group manager as its child and binds the group's sizing dimensions
''' and fields on itself.
''' </summary>
Public Class WrappedWindowGroupADPManager : Inherits AEUEFParametric


    Private oGroupADP As AADPGroupManager = Nothing
    Public Property GroupADP() As AADPGroupManager
        Get
            Return oGroupADP
        End Get
        Set(ByVal value As AADPGroupManager)
            ' Notification fires only when a different reference is assigned.
            If oGroupADP IsNot value Then oGroupADP = value : OnPropertyChanged("GroupADP")
        End Set
    End Property


    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()

        ' Each call replaces any previous GroupADP with a new WindowGroupADPGroupManager and
        ' announces it through OnSubParametricAdded.
        GroupADP = New WindowGroupADPGroupManager
        OnSubParametricAdded(Me, GroupADP)

    End Sub

    ''' <summary>
    ''' Appends GroupADP after the base children, and with SearchRecursively its descendants follow
    ''' it. Example: with recursion and a group manager reporting two children, the result is the
    ''' base children, then the group manager, then those two.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oLI As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If GroupADP IsNot Nothing Then
            oLI.Add(GroupADP)
            If SearchRecursively Then
                oLI.AddRange(GroupADP.GetChildADPs(SearchRecursively))
            End If
        End If

        Return oLI.ToArray
    End Function


    ''' <summary>
    ''' Same sizing bindings as WindowGroupADPGroupManager but without the wrapper and tip-to-tip
    ''' entries; a missing dimension leaves that property unbound.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        'handle propertytodimensions here 
        Dim foundDim As Dimension
        Select Case MyBase.AssignedType
            Case ADPAssignedItemTypes.WindowGroup

                foundDim = AssignedWindowGroup.Dimensions("Manage Sizing")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("ManageSizing", foundDim)

                foundDim = AssignedWindowGroup.Dimensions("Sizing Method")
                If foundDim IsNot Nothing Then Me.PropertyToDimension.Add("SizingMethod", foundDim)

                'handle propertytoOther here 
                Me.PropertyToOther.Add("RawADPs", Nothing)
                Me.PropertyToOther.Add("SizingManager", Nothing)
                Me.PropertyToOther.Add("SizingMethod", AssignedWindowGroup.GrowSize)
                Me.PropertyToOther.Add("StartYCalculationsPKManaged", Nothing)

        End Select
    End Sub

End Class
