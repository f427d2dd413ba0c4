' Keeps an ADP's own values in step with the window, windowset or mull it is assigned to, and with
' the dimensions and questions mapped to its properties. Each Attempt... function first finds the
' property mapped to a changed dimension, question or other item, asks an
' IsSyncRequired...WithEvent check, and only if that returns True runs the matching
' SyncFromAssigned...OnChanged routine. Every ...WithEvent wrapper gives an On... handler the
' first say and falls back to the overridable default only when the handler does not claim the
' call. Numeric checks count a NaN mismatch or a gap above 0.001 as a difference, and sync
' routines log old and new values when HistoryEnabled is set.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.ClassLibrary
Imports WeltaRia
Imports System.Xml.Serialization
Imports ZALDETIA.WindowClassLibrary

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region "Synchronization"

#Region "Sync Assigned Item Data Into ADP"
    ''' <summary>
    ''' Copies one named property from the assigned item onto this ADP; AssignedType picks which of
    ''' AssignedWindow, AssignedWindowset or AssignedMull supplies the value, and a property/type
    ''' pair with no case here is left unchanged.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case "StartX"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        ' The log entry is built before the assignment, so it captures the ADP's
                        ' current value as the old value and the assigned item's value as the new
                        ' one.
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartX.ToString, Me.AssignedWindow.StartX.ToString))
                        Me.StartX = Me.AssignedWindow.StartX
                    Case ADPAssignedItemTypes.Windowset
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartX.ToString, Me.AssignedWindowset.StartX.ToString))
                        Me.StartX = Me.AssignedWindowset.StartX
                    Case ADPAssignedItemTypes.Mull
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartX.ToString, Me.AssignedMull.StartX.ToString))
                        Me.StartX = Me.AssignedMull.StartX
                    Case ADPAssignedItemTypes.WindowGroup
                End Select
            Case "StartY"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartY.ToString, Me.AssignedWindow.StartY.ToString))
                        Me.StartY = Me.AssignedWindow.StartY
                    Case ADPAssignedItemTypes.Windowset
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartY.ToString, Me.AssignedWindowset.StartY.ToString))
                        Me.StartY = Me.AssignedWindowset.StartY
                    Case ADPAssignedItemTypes.Mull
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.StartY.ToString, Me.AssignedMull.StartY.ToString))
                        Me.StartY = Me.AssignedMull.StartY
                    Case ADPAssignedItemTypes.WindowGroup
                End Select
            ' Width and Height are copied only from a mull; for a window or windowset these names
            ' change nothing here.
            Case "Width"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Width.ToString, Me.AssignedMull.Width.ToString))
                        Me.Width = Me.AssignedMull.Width
                End Select
            Case "Height"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Height.ToString, Me.AssignedMull.Height.ToString))
                        Me.Height = Me.AssignedMull.Height
                End Select
            Case "Shape"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Shape.ToString, Me.AssignedWindow.Shape.ToString))
                        Me.Shape = Me.AssignedWindow.Shape
                    Case ADPAssignedItemTypes.Windowset
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Shape.ToString, Me.AssignedWindowset.Shape.ToString))
                        Me.Shape = Me.AssignedWindowset.Shape
                    Case ADPAssignedItemTypes.Mull
                        ' A mull returns its shape as Object; when it is Nothing the Shape
                        ' property is kept and nothing is logged, otherwise the value is cast to
                        ' ExtendedShapes.
                        Dim value As Object = Me.AssignedMull.GetShape
                        If value IsNot Nothing Then
                            If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Shape.ToString, value.ToString))
                            Me.Shape = CType(value, ExtendedShapes)
                        End If
                End Select
            Case "Facing"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Facing.ToString, Me.AssignedWindow.Facing.ToString))
                        Me.Facing = Me.AssignedWindow.Facing
                    Case ADPAssignedItemTypes.Windowset
                        If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Facing.ToString, Me.AssignedWindowset.Facing.ToString))
                        Me.Facing = Me.AssignedWindowset.Facing
                End Select
            ' Copies no value: for a vertical mull it marks the ADP width as Fixed with the Locked
            ' reason, which is the state IsSyncRequiredForOther treats as already in sync. A
            ' horizontal mull leaves the width untouched.
            Case "Hold Width"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.AssignedMull.MullOrientation = MullOrientations.Vertical Then
                            Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
                        End If
                End Select
            ' Mirror of the Hold Width case: only a horizontal mull locks the ADP height as Fixed.
            Case "Hold Height"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                            Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
                        End If
                End Select
            ' The only case not chosen by AssignedType; the sub-unit name is always read from
            ' AssignedWindow.
            Case "SubUnitName"
                If Me.HistoryEnabled Then Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.SubUnitCreationAttributes.SubUnitName, Me.AssignedWindow.SubUnitName))
                Me.SubUnitCreationAttributes.SubUnitName = Me.AssignedWindow.SubUnitName
        End Select
    End Sub

    ''' <summary>
    ''' Matches the changed dimension to a mapped property by BackendName, not by object identity,
    ''' and returns True only when a sync actually ran.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnDimensionChanged(ByVal ChangedDimension As Dimension) As Boolean
        Dim ShouldDraw As Boolean = False
        Dim KeyValuePair As KeyValuePair(Of String, Dimension) = Nothing
        ' Stops at the first entry with the same BackendName, so if two properties map to one
        ' backend name only the first one in dictionary order is synced.
        For Each KeyValuePair In Me.PropertyToDimension
            If KeyValuePair.Value.BackendName = ChangedDimension.BackendName Then
                ShouldDraw = True
                Exit For
            End If
        Next
        ' When nothing matched, KeyValuePair still holds the last entry from the loop; AndAlso
        ' keeps that leftover entry from being checked or synced.
        If ShouldDraw AndAlso Me.IsSyncRequiredForDimensionWithEvent(KeyValuePair.Key, ChangedDimension) Then
            Me.SyncFromAssignedOnDimensionChanged(KeyValuePair.Key, ChangedDimension)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Syncs the value first, then for size properties records that the size now comes from a
    ''' user-set dimension so later sizing keeps it.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOnDimensionChanged(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Me.SyncFromAssignedDimensionWithEvent(PropertyName, TargetDimension)
        Select Case PropertyName
            ' Callout sizes share the Width and Height measurement info with the plain size
            ' dimensions.
            Case "Width", "Height", "CalloutWidth", "CalloutHeight"
                Dim mType As ExtendedMeasurementTypes
                If (PropertyName = "Width") Or (PropertyName = "CalloutWidth") Then
                    mType = ExtendedMeasurementTypes.Width
                Else
                    mType = ExtendedMeasurementTypes.Height
                End If
                Dim mInfo As IMeasurementInfo = Me.GetMeasurementInfo(mType)
                ' With no measurement info only the value sync above takes effect.
                If mInfo IsNot Nothing Then
                    Select Case mInfo.SizingMethod
                        Case MeasurementSizingMethods.Fixed, MeasurementSizingMethods.Proportional
                            If (mInfo.SizingMethodReason And MeasurementSizingMethodReasons.UserSpecified) = 0 Then
                                ' The flag is ORed in so existing reasons stay; for example a
                                ' Fixed width with reason Locked becomes Locked Or UserSpecified
                                ' and keeps its sizing method.
                                mInfo.SizingMethodReason = mInfo.SizingMethodReason Or MeasurementSizingMethodReasons.UserSpecified
                            End If
                        Case Else
                            ' Any other sizing method, such as Standard, is replaced by Fixed with
                            ' UserSpecified as the only reason.
                            Me.TrySetMeasurementSizingMethod(mType, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                    End Select
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Same search-then-check flow as for dimensions, over PropertyToQuestion. With the base
    ''' IsSyncRequiredForQuestion always False, it returns True only when a handler or override asks
    ''' for a sync.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnQuestionChanged(ByVal ChangedQuestion As Question) As Boolean
        Dim ShouldDraw As Boolean = False
        Dim KeyValuePair As KeyValuePair(Of String, Question) = Nothing
        For Each KeyValuePair In Me.PropertyToQuestion
            If KeyValuePair.Value.BackendName = ChangedQuestion.BackendName Then
                ShouldDraw = True
                Exit For
            End If
        Next
        If ShouldDraw AndAlso Me.IsSyncRequiredForQuestionWithEvent(KeyValuePair.Key, ChangedQuestion) Then
            Me.SyncFromAssignedOnQuestionChanged(KeyValuePair.Key, ChangedQuestion)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only delegates; unlike dimensions, a question change does no measurement sizing bookkeeping.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedOnQuestionChanged(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        Me.SyncFromAssignedQuestionWithEvent(PropertyName, TargetQuestion)
    End Sub

    ''' <summary>
    ''' Other items are keyed directly by property name, so no search is needed; a name missing from
    ''' PropertyToOther returns False.
    ''' </summary>
    Public Overridable Function AttemptSyncFromAssignedOnOtherChanged(ByVal PropertyName As String) As Boolean
        If Me.PropertyToOther.ContainsKey(PropertyName) AndAlso Me.IsSyncRequiredForOtherWithEvent(PropertyName, Me.PropertyToOther(PropertyName)) Then
            Me.SyncFromAssignedOnOtherChanged(PropertyName, Me.PropertyToOther(PropertyName))
            Return True
        End If
        Return False
    End Function

    Protected Overridable Sub SyncFromAssignedOnOtherChanged(ByVal PropertyName As String, ByVal TargetObject As Object)
        Me.SyncFromAssignedOtherWithEvent(PropertyName, TargetObject)
    End Sub
#End Region

#Region "Compare ADP Values To Assigned Item"

#Region "Other"
    ''' <summary>
    ''' Returns True as soon as any mapped other property needs syncing and False for an empty map;
    ''' each check goes through the handler wrapper, so handlers can veto or force it.
    ''' </summary>
    Public Function IsSyncRequiredForOthers() As Boolean
        For Each KeyValuePair As KeyValuePair(Of String, Object) In Me.PropertyToOther
            If Me.IsSyncRequiredForOtherWithEvent(KeyValuePair.Key, KeyValuePair.Value) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reports whether the assigned item differs from the ADP for one property, using the same
    ''' property names and AssignedType branches as SyncFromAssignedOther; a mull's shape is not
    ''' compared here, so it never triggers a sync on its own.
    ''' </summary>
    Protected Overridable Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case "StartX"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        ' The assigned value is a Single widened to Double. Both NaN gives
                        ' Abs(NaN) > 0.001 = False, so no sync; 10.0 against 10.0005 is within
                        ' tolerance, while 10.0 against 10.002 needs a sync.
                        If (Double.IsNaN(Me.StartX) <> Single.IsNaN(Me.AssignedWindow.StartX)) OrElse (Math.Abs(Me.StartX - Me.AssignedWindow.StartX) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Windowset
                        If (Double.IsNaN(Me.StartX) <> Single.IsNaN(Me.AssignedWindowset.StartX)) OrElse (Math.Abs(Me.StartX - Me.AssignedWindowset.StartX) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Mull
                        If (Double.IsNaN(Me.StartX) <> Single.IsNaN(Me.AssignedMull.StartX)) OrElse (Math.Abs(Me.StartX - Me.AssignedMull.StartX) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.WindowGroup
                End Select
            Case "StartY"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        If (Double.IsNaN(Me.StartY) <> Single.IsNaN(Me.AssignedWindow.StartY)) OrElse (Math.Abs(Me.StartY - Me.AssignedWindow.StartY) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Windowset
                        If (Double.IsNaN(Me.StartY) <> Single.IsNaN(Me.AssignedWindowset.StartY)) OrElse (Math.Abs(Me.StartY - Me.AssignedWindowset.StartY) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Mull
                        If (Double.IsNaN(Me.StartY) <> Single.IsNaN(Me.AssignedMull.StartY)) OrElse (Math.Abs(Me.StartY - Me.AssignedMull.StartY) > 0.001) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.WindowGroup
                End Select
            Case "Width"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If (Double.IsNaN(Me.Width) <> Single.IsNaN(Me.AssignedMull.Width)) OrElse (Math.Abs(Me.Width - Me.AssignedMull.Width) > 0.001) Then
                            Return True
                        End If
                End Select
            Case "Height"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If (Double.IsNaN(Me.Height) <> Single.IsNaN(Me.AssignedMull.Height)) OrElse (Math.Abs(Me.Height - Me.AssignedMull.Height) > 0.001) Then
                            Return True
                        End If
                End Select
            Case "Shape"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        ' Shapes are compared by their integer values, so the two shape enums only
                        ' have to agree numerically.
                        If CInt(Me.Shape) <> CInt(Me.AssignedWindow.Shape) Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Windowset
                        If CInt(Me.Shape) <> CInt(Me.AssignedWindowset.Shape) Then
                            Return True
                        End If
                End Select
            Case "Facing"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        If Me.Facing <> Me.AssignedWindow.Facing Then
                            Return True
                        End If
                    Case ADPAssignedItemTypes.Windowset
                        If Me.Facing <> Me.AssignedWindowset.Facing Then
                            Return True
                        End If
                End Select
            Case "SubUnitName"
                If Me.AssignedWindow.SubUnitName <> Me.SubUnitCreationAttributes.SubUnitName Then
                    Return True
                End If
            ' A vertical mull needs a sync unless the width is already Fixed with the Locked flag
            ' set; Fixed without Locked, or any other method, returns True. Horizontal mulls never
            ' need it.
            Case "Hold Width"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.AssignedMull.MullOrientation = MullOrientations.Vertical Then
                            Dim mInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                            Select Case mInfo.SizingMethod
                                Case MeasurementSizingMethods.Fixed
                                    If (mInfo.SizingMethodReason And MeasurementSizingMethodReasons.Locked) = 0 Then
                                        Return True
                                    End If
                                Case Else
                                    Return True
                            End Select
                        End If
                End Select
            ' Same rule for height, applied only to horizontal mulls.
            Case "Hold Height"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Mull
                        If Me.AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                            Dim mInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                            Select Case mInfo.SizingMethod
                                Case MeasurementSizingMethods.Fixed
                                    If (mInfo.SizingMethodReason And MeasurementSizingMethodReasons.Locked) = 0 Then
                                        Return True
                                    End If
                                Case Else
                                    Return True
                            End Select
                        End If
                End Select
        End Select
        ' Reached for unknown names and for every property/type pair that matched, so False means
        ' in sync or not handled.
        Return False
    End Function

    ''' <summary>
    ''' A handler that returns True decides the result through the value it leaves in RetVal;
    ''' otherwise the overridable check runs.
    ''' </summary>
    Protected Function IsSyncRequiredForOtherWithEvent(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Dim RetVal As Boolean = False
        If Me.OnDeterminingSyncingRequiredForOther(PropertyName, TargetOther, RetVal) Then
            Return RetVal
        End If
        Return Me.IsSyncRequiredForOther(PropertyName, TargetOther)
    End Function
#End Region

#Region "Drawing"
    ''' <summary>
    ''' Overridable Method to Determine if the ADP should be synced from the assigned drawing.
    ''' </summary>
    ''' <param name="propertyName">Name of the property to check if the sync is required.</param>
    ''' <param name="parameters">List of parameters needed for 2D Drawing</param>
    ''' <returns>Return True if the sync is required else false.</returns>
    ''' <remarks>ADP can have its own implementation but need to return or call the Base Class implementation.</remarks>
    Protected Overridable Function IsSyncRequiredForDrawing(ByVal propertyName As String, _
                                              ByVal parameters As ParametricParameterList) As Boolean
        ' The base ADP never asks for a drawing sync; only overrides or handlers can.
        Return False
    End Function

    ''' <summary>
    ''' "Independent" Handler Method to Determine if the ADP should be synced from the assigned drawing.
    ''' </summary>
    ''' <param name="propertyName">Name of the property to check if the sync is required.</param>
    ''' <param name="parameters">List of parameters needed for 2D Drawing</param>
    ''' <returns>Return True if the sync is required else false.</returns>
    ''' <remarks>ADP can implement the "Independent" Handler but it cannot override this method.</remarks>
    Private Function IsSyncRequiredForDrawingWithEvent(ByVal propertyName As String, _
                                              ByVal parameters As ParametricParameterList) As Boolean
        Dim retVal As Boolean = False
        ' Same handler-first pattern as the other sync checks: True from the handler means retVal
        ' is the answer and the default is skipped.
        If OnDeterminingSyncingRequiredForDrawing(propertyName, parameters, retVal) Then
            Return retVal
        End If
        Return IsSyncRequiredForDrawing(propertyName, parameters)
    End Function
#End Region

#End Region

#Region "Sync ADP Data From Assigned Item"

#Region "Drawing"
    ''' <summary>
    '''  Overridable Method to Sync the ADP parameters from the Drawing
    ''' </summary>
    ''' <param name="propertyName">Name of the property to be synced.</param>
    ''' <param name="parameters">List of parameters needed of 2D drawing.</param>
    ''' <remarks>Derived ADPs can implement this method as needed.</remarks>
    Protected Overridable Sub SyncFromAssignedDrawing(ByVal propertyName As String, _
                                        ByVal parameters As ParametricParameterList)
    End Sub

    ''' <summary>
    ''' "Independent" Method to Sync the ADP parameters from the Drawing.
    ''' </summary>
    ''' <param name="propertyName">Name of the property to be synced.</param>
    ''' <param name="parameters">List of parameters needed of 2D drawing.</param>
    ''' <remarks>Derived ADP can implement this Method as "Independent" Handelr. But they cannot Override this Method.</remarks>
    Private Sub SyncFromAssignedDrawingWithEvent(ByVal propertyName As String, _
                                        ByVal parameters As ParametricParameterList)
        ' Here the handler's True means it already did the sync, so the default routine runs only
        ' when the handler returns False.
        If Not OnSyncingFromAssignedDrawing(propertyName, parameters) Then
            SyncFromAssignedDrawing(propertyName, parameters)
        End If
    End Sub
#End Region

#End Region

#Region "ADP Fetch Methods"
    ''' <summary>
    ''' Custom method to return the ADP that has the dimension.
    ''' </summary>
    ''' <param name="ChangedDimension">The Changed Dimension.</param>
    ''' <returns>Returns the ADP which has the candidate object.</returns>
    ''' <remarks>This method is supplemented to the code generated Member ADP collection.</remarks>
    Public Overridable Function GetChangedDimensionADP(ByVal ChangedDimension As Dimension) As AAdvacnedDrawingParametric
        ' Uses the dictionary's value equality on the Dimension itself, unlike
        ' AttemptSyncFromAssignedOnDimensionChanged, which matches by BackendName; returns this
        ' ADP or Nothing.
        If Me.PropertyToDimension.ContainsValue(ChangedDimension) Then
            Return Me
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Custom method to return the ADP that has the Question.
    ''' </summary>
    ''' <param name="ChangedQuestion">The Changed Question.</param>
    ''' <returns>Returns the ADP which has the candidate object.</returns>
    ''' <remarks>This method is supplemented to the code generated Member ADP collection.</remarks>
    Public Overridable Function GetChangedQuestionADP(ByVal ChangedQuestion As Question) As AAdvacnedDrawingParametric
        ' Same membership test over the question map; Nothing means the question does not belong
        ' to this ADP.
        If Me.PropertyToQuestion.ContainsValue(ChangedQuestion) Then
            Return Me
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Custom method to return the Sub ADP that has the dimension.
    ''' </summary>
    ''' <param name="ChangedDimension">The Changed Dimension.</param>
    ''' <returns>Returns the ADP which has the candidate object.</returns>
    ''' <remarks>This method is supplemented to the code generated Member ADP collection.</remarks>
    Public Overridable Function GetChangedDimensionSubADP(ByVal ChangedDimension As Dimension) As AAdvacnedDrawingParametric
        ' The base ADP has no sub ADPs, so it always returns Nothing; overrides supply their own
        ' search.
        Return Nothing
    End Function

#End Region

#Region "Proteted Methods"
    ''' <summary>
    ''' Compares an ADP property with its dimension: numeric properties use the NaN-or-0.001 rule
    ''' against Value, while Facing, Shape and the hold options compare the ADP state with the text
    ''' of the current answer's BackendName.
    ''' </summary>
    Protected Friend Overridable Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        Dim windowMIBase As IMeasurementInfo
        Dim mullMIBase As IMeasurementInfo
        Select Case PropertyName
            Case "Width"
                If (Double.IsNaN(Me.Width) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.Width - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "Height"
                If (Double.IsNaN(Me.Height) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.Height - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "ShortSide"
                If (Double.IsNaN(Me.ShortSide) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.ShortSide - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "HeadLength"
                If (Double.IsNaN(Me.HeadLength) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.HeadLength - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "Radius"
                If (Double.IsNaN(Me.Radius) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.Radius - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "MinorRadius"
                If (Double.IsNaN(Me.MinorRadius) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.MinorRadius - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "MajorRadius"
                If (Double.IsNaN(Me.MajorRadius) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.MajorRadius - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "XAxis"
                If (Double.IsNaN(Me.XAxis) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.XAxis - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "YAxis"
                If (Double.IsNaN(Me.YAxis) <> Single.IsNaN(TargetDimension.Value)) OrElse (Math.Abs(Me.YAxis - TargetDimension.Value) > 0.001) Then
                    Return True
                End If
            Case "Facing"
                ' A dimension with no current answer never forces a Facing sync, whereas for the
                ' hold options below a missing answer does.
                If TargetDimension.CurrentAnswer IsNot Nothing AndAlso Me.Facing.ToString <> TargetDimension.CurrentAnswer.BackendName Then
                    Return True
                End If
            Case "Hold Width"
                ' With no width measurement info the hold option never needs syncing.
                If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) Then
                    windowMIBase = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                    ' Standard pairs with the answer "No", Fixed with "Yes - Fixed" and
                    ' Proportional with "Yes - Proportional"; any other sizing method returns
                    ' False.
                    Select Case windowMIBase.SizingMethod
                        Case MeasurementSizingMethods.Standard
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "No" Then Return True
                            Else
                                Return True
                            End If
                        Case MeasurementSizingMethods.Fixed
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "Yes - Fixed" Then Return True
                            Else
                                Return True
                            End If
                        Case MeasurementSizingMethods.Proportional
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "Yes - Proportional" Then Return True
                            Else
                                Return True
                            End If
                    End Select
                End If
            Case "Hold Height"
                If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) Then
                    mullMIBase = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                    ' Same pairing as Hold Width, using the height measurement info.
                    Select Case mullMIBase.SizingMethod
                        Case MeasurementSizingMethods.Standard
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "No" Then Return True
                            Else
                                Return True
                            End If
                        Case MeasurementSizingMethods.Fixed
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "Yes - Fixed" Then Return True
                            Else
                                Return True
                            End If
                        Case MeasurementSizingMethods.Proportional
                            If TargetDimension.CurrentAnswer IsNot Nothing Then
                                If TargetDimension.CurrentAnswer.BackendName <> "Yes - Proportional" Then Return True
                            Else
                                Return True
                            End If
                    End Select
                End If
            Case "Shape"
                ' Shape is compared with the dimension only for window groups; other assigned
                ' types take their shape through the other-item path.
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.WindowGroup
                        If TargetDimension.CurrentAnswer IsNot Nothing AndAlso Me.Shape.ToString <> TargetDimension.CurrentAnswer.BackendName.ToString Then
                            Return True
                        End If
                End Select
            Case "CalloutWidth"
                ' Callout sizes are matched against the answer list instead of a raw Value, so
                ' they go to the shared answer-matching helper.
                Return IsSyncRequiredForCallSize(Me.Width, TargetDimension)
            Case "CalloutHeight"
                Return IsSyncRequiredForCallSize(Me.Height, TargetDimension)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Decides whether the callout answer should change to reflect propertyValue. It returns False
    ''' when the current answer is already a custom answer, meaning FloatValue below -0.001, or
    ''' already equals the value within 0.001; otherwise it picks the best answer and compares it
    ''' with the current one.
    ''' </summary>
    Protected Shared Function IsSyncRequiredForCallSize(propertyValue As Double, target As ICommonQAndA2) As Boolean
        If target.CurrentAnswer IsNot Nothing Then
            'handle the custom case
            If target.CurrentAnswer.FloatValue < -1 * 0.001 _
                OrElse Math.Abs(target.CurrentAnswer.FloatValue - propertyValue) < 0.001 Then
                Return False
            End If
        End If

        'we are trying to find the best possible match with no floating point error
        'prefer the most specific answer (based on float value) that matches
        Dim bestAnswer As Answer = Nothing
        ' The fallback custom answer starts from the shared helper and is replaced by any answer
        ' in the list whose FloatValue is -99.
        Dim defaultCustomAnswer As Answer = SharedLibrary.QnAHelpers.GetCustomCallSize(target)

        'loop through the answers and find the best match
        For Each answer As Answer In target.Answers
            ' Later matches overwrite earlier ones, so the last matching visible answer in list
            ' order wins, and the last -99 answer becomes the fallback.
            If Math.Abs(answer.FloatValue - (-99)) < 0.001 Then
                'remember the custom answer in case we don't find anything
                defaultCustomAnswer = answer
            ElseIf answer.Visible AndAlso Math.Abs(answer.FloatValue - 0) < 0.001 AndAlso propertyValue < 0.001 Then
                bestAnswer = answer
            ElseIf answer.Visible AndAlso GeneralMath.EqualWithinTolerance(answer.FloatValue, propertyValue, 0.001) Then
                bestAnswer = answer
            End If
        Next

        'if we didn't find a good match then either set it to the custom answer or if there is none, leave it alone
        If bestAnswer Is Nothing Then
            ' Example: with property 40, answers 24, 36 and -99, and current answer 24, nothing
            ' matches, so the -99 answer is chosen and the result is True. With property 36, the
            ' 36 answer is chosen instead.
            bestAnswer = defaultCustomAnswer
        End If

        'we've done our best, now is the dimension value different or not?
        Return bestAnswer IsNot target.CurrentAnswer
    End Function

    ''' <summary>
    ''' Handler-first wrapper used by AttemptSyncFromAssignedOnDimensionChanged; retVal is returned
    ''' only when the handler claims the decision.
    ''' </summary>
    Protected Function IsSyncRequiredForDimensionWithEvent(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        Dim retVal As Boolean = False
        If OnDeterminingSyncingRequiredForDimension(PropertyName, TargetDimension, retVal) Then
            Return retVal
        End If
        Return IsSyncRequiredForDimension(PropertyName, TargetDimension)
    End Function

    ''' <summary>
    ''' The base ADP never asks for a question sync, so overrides or handlers must provide any
    ''' question-driven sync.
    ''' </summary>
    Protected Overridable Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        Return False
    End Function

    Protected Function IsSyncRequiredForQuestionWithEvent(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        Dim retVal As Boolean = False
        ' Same handler-first pattern as the dimension check, used by
        ' AttemptSyncFromAssignedOnQuestionChanged.
        If OnDeterminingSyncingRequiredForQuestion(PropertyName, TargetQuestion, retVal) Then
            Return retVal
        End If
        Return IsSyncRequiredForQuestion(PropertyName, TargetQuestion)
    End Function

#End Region

#End Region

End Class
