' Keeps a drawing parametric and the item assigned to it (a window, windowset, mull or window
' group) in step, in both directions. SyncToAssignedOther pushes this object's values onto the
' assigned item. SyncFromAssigned and the Attempt* methods pull values back in from three maps:
' PropertyToDimension, PropertyToQuestion and PropertyToOther, each keyed by property name. Every
' pull is gated by the matching IsSyncRequiredFor* check. Every push, pull and check first raises
' an On* hook that can take over the work. When the parent is a grid manager, width and height
' pulls can also rewrite that grid's column and row definitions.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Xml.XPath
Imports System.Security.Permissions

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, ComponentModel.INotifyPropertyChanged

#Region " ADP Data Sync At Assignment Time "
    ''' <summary>
    ''' Pushes one named property from this object onto the assigned item. The branch is chosen by
    ''' AssignedType, so the assigned object for that type (AssignedWindow, AssignedWindowset or
    ''' AssignedMull) must already be set when a matching name arrives. Names with no case fall
    ''' through and change nothing.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        Dim SyncHandled As Boolean = False
        ' The hook runs before the built-in mapping. A handler that sets SyncHandled to True
        ' replaces the whole Select below for this call, so a subclass can override one property
        ' without copying the rest.
        Me.OnSyncingToAssignedOther(PropertyName, TargetObject, SyncHandled)

        If SyncHandled = False Then
            Select Case PropertyName
                Case "StartX"
                    ' Only window, windowset and mull carry a start position here; a window group
                    ' is matched but left unchanged, like any other type.
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.AssignedWindow.StartX = Me.StartX
                        Case ADPAssignedItemTypes.Windowset
                            Me.AssignedWindowset.StartX = Me.StartX
                        Case ADPAssignedItemTypes.Mull
                            Me.AssignedMull.StartX = Me.StartX
                        Case ADPAssignedItemTypes.WindowGroup
                        Case Else
                    End Select
                Case "StartY"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.AssignedWindow.StartY = Me.StartY
                        Case ADPAssignedItemTypes.Windowset
                            Me.AssignedWindowset.StartY = Me.StartY
                        Case ADPAssignedItemTypes.Mull
                            Me.AssignedMull.StartY = Me.StartY
                        Case ADPAssignedItemTypes.WindowGroup
                        Case Else
                    End Select
                ' For a mull, the meaning of Width depends on its orientation. A horizontal mull
                ' keeps the width in its Value, and any other orientation keeps it in its Width.
                ' For example, Width 30 on a horizontal mull sets AssignedMull.Value to 30 and
                ' leaves AssignedMull.Width as it was.
                Case "Width"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Me.AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                                Me.AssignedMull.Value = Me.Width
                            Else
                                Me.AssignedMull.Width = Me.Width
                            End If
                    End Select
                ' Mirrors the Width case with the orientation reversed: only a vertical mull
                ' stores the pushed height in its Value, and any other mull stores it in Height.
                Case "Height"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Me.AssignedMull.MullOrientation = MullOrientations.Vertical Then
                                Me.AssignedMull.Value = Me.Height
                            Else
                                Me.AssignedMull.Height = Me.Height
                            End If
                    End Select
                ' Shape is pushed only to a window; a windowset or any other type keeps its own
                ' shape.
                Case "Shape"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.AssignedWindow.Shape = Me.Shape
                        Case ADPAssignedItemTypes.Windowset
                        Case Else
                    End Select
                Case "Facing"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.AssignedWindow.Facing = Me.Facing
                        Case ADPAssignedItemTypes.Windowset
                            Me.AssignedWindowset.Facing = Me.Facing
                        Case Else
                    End Select
                ' Not gated by AssignedType, so this relies on AssignedWindow being set whenever a
                ' SubUnitName sync is requested. The value comes from SubUnitCreationAttributes,
                ' not from a property of this object.
                Case "SubUnitName"
                    Me.AssignedWindow.SubUnitName = Me.SubUnitCreationAttributes.SubUnitName
            End Select
        End If
    End Sub
#End Region

#Region " ADP Data Sync For Group Management "
    ''' <summary>
    ''' Full pull pass over all three maps, in a fixed order: dimensions first, then questions, then
    ''' other values. Each entry is synced only if its IsSyncRequiredFor* check says the values
    ''' differ, so running this repeatedly on an unchanged item makes no assignments.
    ''' </summary>
    Public Sub SyncFromAssigned()
        ' The dimension pass runs first. Its Width and Height cases can lock grid columns and rows
        ' before the Other pass rewrites their values from the mull.
        For Each PropertyToDimensionKVP As KeyValuePair(Of String, Dimension) In Me.PropertyToDimension
            If Me.IsSyncRequiredForDimension(PropertyToDimensionKVP.Key, PropertyToDimensionKVP.Value) = True Then
                Me.SyncFromAssignedDimension(PropertyToDimensionKVP.Key, PropertyToDimensionKVP.Value)
            End If
        Next

        For Each PropertyToQuestionKVP As KeyValuePair(Of String, Question) In Me.PropertyToQuestion
            If Me.IsSyncRequiredForQuestion(PropertyToQuestionKVP.Key, PropertyToQuestionKVP.Value) = True Then
                Me.SyncFromAssignedQuestion(PropertyToQuestionKVP.Key, PropertyToQuestionKVP.Value)
            End If
        Next

        ' PropertyToOther values are passed through as plain objects. The base Other sync reads
        ' from the assigned item directly, so these values matter only to hook handlers.
        For Each PropertyToOtherKVP As KeyValuePair(Of String, Object) In Me.PropertyToOther
            If Me.IsSyncRequiredForOther(PropertyToOtherKVP.Key, PropertyToOtherKVP.Value) = True Then
                Me.SyncFromAssignedOther(PropertyToOtherKVP.Key, PropertyToOtherKVP.Value)
            End If
        Next
    End Sub

#Region " SyncFromAssigned Methods (Override) "
    ''' <summary>
    ''' Pulls the value of one dimension into the named property. Numeric dimensions are copied from
    ''' TargetDimension.Value. The Hold and Shape entries are read from the dimension's
    ''' CurrentAnswer instead.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Dim SyncHandled As Boolean = False
        ' Runs the hook first; if it sets SyncHandled, none of the built-in cases below apply.
        Me.OnSyncingFromAssignedDimension(PropertyName, TargetDimension, SyncHandled)

        If SyncHandled = False Then
            Select Case PropertyName
                ' When this object sits in a grid, a width taken from a dimension also fixes its
                ' grid column. The column is switched to Absolute sizing, locked, and given the
                ' same value. For example, a dimension value of 24 for an object in column 2
                ' leaves ColumnDefinitions(2) Absolute, Locked and at 24.
                Case "Width"
                    Me.Width = TargetDimension.Value
                    ' The AndAlso short-circuit keeps ParentADP from being dereferenced when it is
                    ' Nothing.
                    If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                        Dim GridManager As AADPGridManager = Me.ParentADP
                        If Not GridManager Is Nothing Then
                            Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)
                            ' An Empty position means the grid manager did not place this object.
                            ' No column is then touched, although Width itself has already been
                            ' set above.
                            If ParentGridPosition <> ADPGridPosition.Empty Then
                                GridManager.ColumnDefinitions(ParentGridPosition.Column).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute
                                GridManager.ColumnDefinitions(ParentGridPosition.Column).Locked = True
                                GridManager.ColumnDefinitions(ParentGridPosition.Column).Value = TargetDimension.Value
                            End If
                        End If

                    End If
                ' Row counterpart of the Width case: the object's grid row becomes Absolute,
                ' locked, and set to the dimension value.
                Case "Height"
                    Me.Height = TargetDimension.Value
                    If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                        Dim GridManager As AADPGridManager = Me.ParentADP
                        If Not GridManager Is Nothing Then
                            Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)

                            If ParentGridPosition <> ADPGridPosition.Empty Then
                                GridManager.RowDefinitions(ParentGridPosition.Row).SizingMethod = ADPGridManagerRowSizingMethods.Absolute
                                GridManager.RowDefinitions(ParentGridPosition.Row).Locked = True
                                GridManager.RowDefinitions(ParentGridPosition.Row).Value = TargetDimension.Value
                            End If
                        End If

                    End If
                Case "ShortSide"
                    Me.ShortSide = TargetDimension.Value
                Case "HeadLength"
                    Me.HeadLength = TargetDimension.Value
                Case "Radius"
                    Me.Radius = TargetDimension.Value
                Case "MinorRadius"
                    Me.MinorRadius = TargetDimension.Value
                Case "MajorRadius"
                    Me.MajorRadius = TargetDimension.Value
                ' Converts the dimension's chosen answer into a sizing method for the width
                ' measurement: "Yes - Fixed" gives Fixed, "No" gives Standard, and "Yes -
                ' Proportional" gives Proportional. Nothing changes when there is no answer, when
                ' no width measurement info exists, or when the answer matches none of these
                ' names.
                Case "Hold Width"
                    If TargetDimension.CurrentAnswer Is Nothing = False Then
                        If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) = True Then
                            Dim MeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                            Select Case TargetDimension.CurrentAnswer.BackendName
                                Case "Yes - Fixed"
                                    ' Measurement info is replaced only when the sizing method
                                    ' actually differs, so an answer that already matches leaves
                                    ' the existing info object in place.
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Fixed Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Width, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Fixed, True))
                                    End If
                                Case "No"
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Standard Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Width, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Standard, True))
                                    End If
                                Case "Yes - Proportional"
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Proportional Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Width, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Proportional, True))
                                    End If
                            End Select
                        End If
                    End If
                ' Height counterpart of Hold Width, using the same answer-to-sizing-method mapping
                ' on the height measurement info.
                Case "Hold Height"
                    If TargetDimension.CurrentAnswer Is Nothing = False Then
                        If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) = True Then
                            Dim MeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                            Select Case TargetDimension.CurrentAnswer.BackendName
                                Case "Yes - Fixed"
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Fixed Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Height, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Fixed, True))
                                    End If
                                Case "No"
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Standard Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Height, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Standard, True))
                                    End If
                                Case "Yes - Proportional"
                                    If MeasurementInfo.SizingMethod <> MeasurementSizingMethods.Proportional Then
                                        Me.SetMeasurementInfo(ExtendedMeasurementTypes.Height, AMeasurementInfo.GetMeasurementInfo(MeasurementSizingMethods.Proportional, True))
                                    End If
                            End Select
                        End If
                    End If
                Case "Lock Width"
                Case "Lock Height"
                ' Only a window group takes its shape from a dimension. The answer's BackendName
                ' must exactly match an ExtendedShapes member name for the Integer value to be
                ' stored.
                Case "Shape"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.WindowGroup
                            If TargetDimension.CurrentAnswer Is Nothing = False Then
                                Try
                                    ' If Enum.Parse throws for a name that isn't an ExtendedShapes
                                    ' member, the exception is caught and Shape keeps its previous
                                    ' value.
                                    Me.Shape = CInt([Enum].Parse(GetType(ExtendedShapes), TargetDimension.CurrentAnswer.BackendName))
                                Catch ex As Exception
                                End Try
                            End If
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Question counterpart of SyncFromAssignedDimension. Any question sync comes from the
    ''' OnSyncingFromAssignedQuestion hook, because no property name is matched after it.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        Dim SyncHandled As Boolean = False
        Me.OnSyncingFromAssignedQuestion(PropertyName, TargetQuestion, SyncHandled)

        If SyncHandled = False Then
            Select Case PropertyName
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Pulls non-dimension values straight from the assigned item, choosing the source by
    ''' AssignedType. TargetOther is not read by the built-in cases; it is only handed to the hook.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Dim SyncHandled As Boolean = False
        Me.OnSyncingFromAssignedOther(PropertyName, TargetOther, SyncHandled)

        If SyncHandled = False Then
            Select Case PropertyName
                ' Start positions are copied back only from a window, windowset or mull; a window
                ' group and other types leave StartX unchanged.
                Case "StartX"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.StartX = Me.AssignedWindow.StartX
                        Case ADPAssignedItemTypes.Windowset
                            Me.StartX = Me.AssignedWindowset.StartX
                        Case ADPAssignedItemTypes.Mull
                            Me.StartX = Me.AssignedMull.StartX
                        Case ADPAssignedItemTypes.WindowGroup
                        Case Else
                    End Select
                Case "StartY"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.StartY = Me.AssignedWindow.StartY
                        Case ADPAssignedItemTypes.Windowset
                            Me.StartY = Me.AssignedWindowset.StartY
                        Case ADPAssignedItemTypes.Mull
                            Me.StartY = Me.AssignedMull.StartY
                        Case ADPAssignedItemTypes.WindowGroup
                        Case Else
                    End Select
                ' For a mull, Width is always copied from the mull's Width. The grid column is
                ' also updated, but only for a horizontal mull, and only its value: the column's
                ' sizing method and lock are left as they are.
                Case "Width"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            Me.Width = Me.AssignedMull.Width
                            If Me.AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                                If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                    Dim GridManager As AADPGridManager = Me.ParentADP
                                    If Not GridManager Is Nothing Then
                                        Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)
                                        ' Same Empty-position guard as the dimension path: an
                                        ' object the grid didn't place leaves the column
                                        ' definitions untouched.
                                        If ParentGridPosition <> ADPGridPosition.Empty Then
                                            GridManager.ColumnDefinitions(ParentGridPosition.Column).Value = Me.AssignedMull.Width
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                ' Row counterpart of the Width case. Height comes from the mull's Height, and a
                ' vertical mull also updates its grid row's value.
                Case "Height"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            Me.Height = Me.AssignedMull.Height
                            If Me.AssignedMull.MullOrientation = MullOrientations.Vertical Then
                                If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                    Dim GridManager As AADPGridManager = Me.ParentADP
                                    If Not GridManager Is Nothing Then
                                        Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)
                                        If ParentGridPosition <> ADPGridPosition.Empty Then
                                            GridManager.RowDefinitions(ParentGridPosition.Row).Value = Me.AssignedMull.Height
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                ' Shape is pulled from a window or a windowset, but SyncToAssignedOther pushes it
                ' only to a window.
                Case "Shape"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.Shape = Me.AssignedWindow.Shape
                        Case ADPAssignedItemTypes.Windowset
                            Me.Shape = Me.AssignedWindowset.Shape
                        Case Else
                    End Select
                Case "Facing"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            Me.Facing = Me.AssignedWindow.Facing
                        Case ADPAssignedItemTypes.Windowset
                            Me.Facing = Me.AssignedWindowset.Facing
                        Case Else
                    End Select
                ' For a horizontal mull in a grid, its column becomes Absolute and takes the
                ' mull's Value. This is the Value that SyncToAssignedOther fills from Width for
                ' horizontal mulls.
                Case "Hold Width"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Me.AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                                If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                    Dim GridManager As AADPGridManager = Me.ParentADP
                                    If Not GridManager Is Nothing Then
                                        Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)
                                        If ParentGridPosition <> ADPGridPosition.Empty Then
                                            GridManager.ColumnDefinitions(ParentGridPosition.Column).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute
                                            GridManager.ColumnDefinitions(ParentGridPosition.Column).Value = Me.AssignedMull.Value
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                ' For a vertical mull in a grid, its row becomes Absolute and takes the mull's
                ' Value. Unlike the dimension path, the row is not locked here.
                Case "Hold Height"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Me.AssignedMull.MullOrientation = MullOrientations.Vertical Then
                                If Not Me.ParentADP Is Nothing AndAlso Me.ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                    Dim GridManager As AADPGridManager = Me.ParentADP
                                    If Not GridManager Is Nothing Then
                                        Dim ParentGridPosition As ADPGridPosition = GridManager.GetADPPosition(Me)
                                        If ParentGridPosition <> ADPGridPosition.Empty Then
                                            GridManager.RowDefinitions(ParentGridPosition.Row).SizingMethod = ADPGridManagerRowSizingMethods.Absolute
                                            GridManager.RowDefinitions(ParentGridPosition.Row).Value = Me.AssignedMull.Value
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                ' Reverse of the push case. It also reads AssignedWindow without checking
                ' AssignedType, so a window must be assigned.
                Case "SubUnitName"
                    Me.SubUnitCreationAttributes.SubUnitName = Me.AssignedWindow.SubUnitName
            End Select
        End If
    End Sub
#End Region

#Region " SyncFromAssigned methods for Individual Items - Dimension "
    ''' <summary>
    ''' Syncs a single dimension after it changes. The changed dimension is matched to a property by
    ''' BackendName, not by object identity. The return value is True only when a matching entry was
    ''' found and a sync was actually needed and performed.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnDimensionChanged(ByVal ChangedDimension As Dimension) As Boolean
        Dim PropertyFound As Boolean = False
        Dim FoundPropertyToDimensionKVP As New KeyValuePair(Of String, Dimension)
        For Each PropertyToDimensionKVP As KeyValuePair(Of String, Dimension) In Me.PropertyToDimension
            ' The first entry whose BackendName matches wins, and Exit For stops the search. If
            ' two properties map to dimensions with the same BackendName, only the first one in
            ' enumeration order is synced.
            If PropertyToDimensionKVP.Value.BackendName = ChangedDimension.BackendName Then
                PropertyFound = True
                FoundPropertyToDimensionKVP = PropertyToDimensionKVP
                Exit For
            End If
        Next

        If PropertyFound = True Then
            ' The check and the sync use ChangedDimension rather than the stored map value, so the
            ' sync reads the caller's current instance.
            If Me.IsSyncRequiredForDimension(FoundPropertyToDimensionKVP.Key, ChangedDimension) = True Then
                Me.SyncFromAssignedOnDimensionChanged(FoundPropertyToDimensionKVP.Key, ChangedDimension)
                Return True
            End If
        End If

        ' Returns False both when no property maps to the dimension and when one does but its
        ' values already agree.
        Return False
    End Function

    ''' <summary>
    ''' Separate overridable step so subclasses can treat change-driven syncs differently from a
    ''' full SyncFromAssigned pass; by default it defers to the same dimension sync.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOnDimensionChanged(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Me.SyncFromAssignedDimension(PropertyName, TargetDimension)
    End Sub
#End Region

#Region " SyncFromAssigned methods for Multiple Items - Question "
    ''' <summary>
    ''' Question counterpart of AttemptSyncFromAssignedOnDimensionChanged, with the same
    ''' first-match-by-BackendName lookup and the same True-only-if-synced result.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnQuestionChanged(ByVal ChangedQuestion As Question) As Boolean
        Dim PropertyFound As Boolean = False
        Dim FoundPropertyToQuestionKVP As New KeyValuePair(Of String, Question)
        For Each PropertyToQuestionKVP As KeyValuePair(Of String, Question) In Me.PropertyToQuestion
            If PropertyToQuestionKVP.Value.BackendName = ChangedQuestion.BackendName Then
                PropertyFound = True
                FoundPropertyToQuestionKVP = PropertyToQuestionKVP
                Exit For
            End If
        Next

        If PropertyFound = True Then
            If Me.IsSyncRequiredForQuestion(FoundPropertyToQuestionKVP.Key, ChangedQuestion) = True Then
                Me.SyncFromAssignedOnQuestionChanged(FoundPropertyToQuestionKVP.Key, ChangedQuestion)
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Overridable step for change-driven question syncs; by default it calls the same routine as
    ''' the full pass.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOnQuestionChanged(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        Me.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
    End Sub
#End Region

#Region " SyncFromAssigned methods for Other - Question "
    ''' <summary>
    ''' Unlike the dimension and question variants, other values are looked up directly by property
    ''' name. An unknown name returns False without raising any hook.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnOtherChanged(ByVal PropertyName As String) As Boolean
        If Me.PropertyToOther.ContainsKey(PropertyName) = True Then
            If Me.IsSyncRequiredForOther(PropertyName, Me.PropertyToOther(PropertyName)) = True Then
                Me.SyncFromAssignedOnOtherChanged(PropertyName, Me.PropertyToOther(PropertyName))
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Overridable step for change-driven syncs of other values; by default it defers to
    ''' SyncFromAssignedOther.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOnOtherChanged(ByVal PropertyName As String, ByVal TargetObject As Object)
        Me.SyncFromAssignedOther(PropertyName, TargetObject)
    End Sub
#End Region

#Region " IsSyncRequired Methods "
    ''' <summary>
    ''' Reports whether any entry in the three maps differs from this object. It checks dimensions
    ''' first, then questions, then other values, and stops at the first True, so later hooks may
    ''' not be raised.
    ''' </summary>
    Public Function IsSyncRequired() As Boolean
        Dim SyncRequired As Boolean = False

        SyncRequired = Me.IsSyncRequiredForDimensions()

        If SyncRequired = False Then
            SyncRequired = Me.IsSyncRequiredForQuestions()

            If SyncRequired = False Then
                SyncRequired = Me.IsSyncRequiredForOthers()
            End If
        End If

        Return SyncRequired
    End Function

    ''' <summary>
    ''' Stops at the first dimension that needs syncing; an empty map yields False.
    ''' </summary>
    Public Function IsSyncRequiredForDimensions() As Boolean
        For Each PropertyToDimensionKVP As KeyValuePair(Of String, Dimension) In Me.PropertyToDimension
            If Me.IsSyncRequiredForDimension(PropertyToDimensionKVP.Key, PropertyToDimensionKVP.Value) = True Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function IsSyncRequiredForQuestions() As Boolean
        For Each PropertyToQuestionKVP As KeyValuePair(Of String, Question) In Me.PropertyToQuestion
            If Me.IsSyncRequiredForQuestion(PropertyToQuestionKVP.Key, PropertyToQuestionKVP.Value) = True Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Stops at the first entry whose IsSyncRequiredForOther returns True. An empty PropertyToOther
    ''' map gives False.
    ''' </summary>
    Public Function IsSyncRequiredForOthers() As Boolean
        For Each PropertyToOtherKVP As KeyValuePair(Of String, Object) In Me.PropertyToOther
            If Me.IsSyncRequiredForOther(PropertyToOtherKVP.Key, PropertyToOtherKVP.Value) = True Then
                Return True
            End If
        Next

        Return False
    End Function

#Region " Protected Methods (Override) "
    ''' <summary>
    ''' Decides whether one dimension differs from the matching property. Numeric properties are
    ''' compared with a 0.001 tolerance. The Hold entries compare the sizing method with the
    ''' expected answer, and Shape compares text for window groups only.
    ''' </summary>
    Protected Overridable Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        Dim SyncCheckHandled As Boolean = False
        Dim SyncRequired As Boolean = False
        ' If the hook sets SyncCheckHandled, its SyncRequired value is returned as-is and none of
        ' the built-in comparisons run.
        Me.OnDeterminingSyncingRequiredForDimension(PropertyName, TargetDimension, SyncCheckHandled, SyncRequired)

        If SyncCheckHandled = False Then
            Select Case PropertyName
                Case "Width"
                    ' Uses a tolerance instead of exact equality, so floating-point noise does not
                    ' trigger a sync. For example, Width 36 against a dimension of 36.0005 differs
                    ' by 0.0005 and is not synced, while 36.002 differs by 0.002 and is.
                    If Math.Abs(Me.Width - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "Height"
                    If Math.Abs(Me.Height - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "ShortSide"
                    If Math.Abs(Me.ShortSide - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "HeadLength"
                    If Math.Abs(Me.HeadLength - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "Radius"
                    If Math.Abs(Me.Radius - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "MinorRadius"
                    If Math.Abs(Me.MinorRadius - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                Case "MajorRadius"
                    If Math.Abs(Me.MajorRadius - TargetDimension.Value) > 0.001 Then
                        Return True
                    End If
                ' The axis entries always report a required sync. The base
                ' SyncFromAssignedDimension has no case for them, so any update for them comes
                ' from the sync hook.
                Case "X-Axis"
                    Return True
                Case "Y-Axis"
                    Return True
                ' A sync is needed when the dimension's answer disagrees with the current sizing
                ' method: Standard expects "No", Fixed expects "Yes - Fixed", and Proportional
                ' expects "Yes - Proportional". A missing answer also counts as needing a sync. If
                ' no width measurement info exists, the result is False.
                Case "Hold Width"
                    If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) = True Then
                        Dim MeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                        Select Case MeasurementInfo.SizingMethod
                            Case MeasurementSizingMethods.Standard
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "No" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                            Case MeasurementSizingMethods.Fixed
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "Yes - Fixed" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                            Case MeasurementSizingMethods.Proportional
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "Yes - Proportional" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                        End Select
                    End If
                ' Height counterpart of Hold Width, with the same answer-to-sizing-method
                ' expectations and the same True result when there is no answer.
                Case "Hold Height"
                    If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) = True Then
                        Dim MeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                        Select Case MeasurementInfo.SizingMethod
                            Case MeasurementSizingMethods.Standard
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "No" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                            Case MeasurementSizingMethods.Fixed
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "Yes - Fixed" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                            Case MeasurementSizingMethods.Proportional
                                If TargetDimension.CurrentAnswer Is Nothing = False Then
                                    If TargetDimension.CurrentAnswer.BackendName <> "Yes - Proportional" Then
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                        End Select
                    End If
                Case "Lock Width"
                Case "Lock Height"
                ' Only window groups are checked for shape. The check compares the enum's name,
                ' from ToString, with the answer's ToString text, and a missing answer means no
                ' sync is needed.
                Case "Shape"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.WindowGroup
                            If TargetDimension.CurrentAnswer Is Nothing = False Then
                                If Me.Shape.ToString <> TargetDimension.CurrentAnswer.ToString Then
                                    Return True
                                End If
                            End If
                    End Select
            End Select
        Else
            ' Result supplied by the hook handler, which takes the place of the built-in
            ' comparisons.
            Return SyncRequired
        End If

        ' Reached when a property name has no case, or when its case found the values already in
        ' agreement.
        Return False
    End Function

    ''' <summary>
    ''' Question counterpart of IsSyncRequiredForDimension. Apart from the hook, it returns False
    ''' for every property name, so questions are synced only when a handler asks for it.
    ''' </summary>
    Protected Overridable Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        Dim SyncCheckHandled As Boolean = False
        Dim SyncRequired As Boolean = False
        Me.OnDeterminingSyncingRequiredForQuestion(PropertyName, TargetQuestion, SyncCheckHandled, SyncRequired)

        If SyncCheckHandled = False Then
            Select Case PropertyName
            End Select
        Else
            Return SyncRequired
        End If

        Return False
    End Function
#End Region
#End Region

#End Region

End Class
