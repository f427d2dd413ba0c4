' Represents a window cell in a sunroom grid and keeps its calculated size in step with its
' assigned window's dimensions. It turns syncing on at construction, so the inherited grid
' recalculation raises a sync-to-window request, and after each recalculation it pushes its sizes
' to the assigned dimensions. Incoming callout, width and height answers can mark the width or
' height as fixed. Outgoing width and height values are copied onto the window's "Call Width" and
' "Call Height" answers, and a user-set height can also fix and update the parent set's overall
' height.
Imports System.Drawing

Imports WeltaRia.ExtendedUtilityEquationControlFramework

Public Class SunroomWindow
    Inherits ASunroomGridManager

#Region " Constructors "

    ''' <summary>
    ''' SyncingEnabled makes the base recalculation raise OnSyncToWindowRequestedFromRecalculation;
    ''' drawing sync is switched off separately.
    ''' </summary>
    Public Sub New()
        Me.SyncingEnabled = True
        Me.SyncSettings.SyncDrawing = False

    End Sub

#End Region

#Region " Properties "


    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SunroomWindow
        End Get
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Set to determine special syncing CallHeight & CallWidth
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetDimension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        ' For the two callout properties, a missing, hidden or unanswered dimension blocks sync
        ' outright. Passing these checks still leaves the final decision to the base class.
        Select Case PropertyName
            Case "CalloutWidth", "CalloutHeight"
                'Need to make sure that the callout width/height is set before we allow the ADP to set it as fixed
                If TargetDimension Is Nothing Then
                    Return False
                ElseIf TargetDimension.Visible = False Then
                    Return False
                ElseIf TargetDimension.CurrentAnswer Is Nothing Then
                    Return False
                End If
        End Select
        Return MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension)

    End Function

    ''' <summary>
    ''' The base sync runs first. A positive callout answer then fixes the matching measurement,
    ''' with reason UserSpecified only when a user gave the answer and None otherwise. A zero or
    ''' negative answer leaves the sizing method unchanged. TargetDimension must not be Nothing,
    ''' because it is dereferenced without a check.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)

        Select Case PropertyName
            Case "CalloutWidth"
                If Not TargetDimension.CurrentAnswer Is Nothing AndAlso TargetDimension.CurrentAnswer.FloatValue > 0 Then
                    Dim SizeReason As MeasurementSizingMethodReasons = MeasurementSizingMethodReasons.None
                    If TargetDimension.AnsweredBy = AnsweredBy.User Then
                        SizeReason = MeasurementSizingMethodReasons.UserSpecified

                    End If
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, SizeReason)

                End If
            Case "CalloutHeight"
                If Not TargetDimension.CurrentAnswer Is Nothing AndAlso TargetDimension.CurrentAnswer.FloatValue > 0 Then
                    Dim SizeReason As MeasurementSizingMethodReasons = MeasurementSizingMethodReasons.None
                    If TargetDimension.AnsweredBy = AnsweredBy.User Then
                        SizeReason = MeasurementSizingMethodReasons.UserSpecified

                    End If
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, SizeReason)

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Only changes made by a user fix the width or height here; system answers leave the sizing
    ''' method alone. Only the height branch reaches the parent.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOnDimensionChanged(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncFromAssignedOnDimensionChanged(PropertyName, TargetDimension)

        Select Case PropertyName
            Case "Width"
                If TargetDimension.AnsweredBy = AnsweredBy.User Then
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)

                End If
            Case "Height"
                If TargetDimension.AnsweredBy = AnsweredBy.User Then
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                    'See if we can sync our assigned dimensions and our parent's
                    Dim parentADP As SunroomWindowSetGridManager = CType(Me.ParentADP, SunroomWindowSetGridManager)
                    ' ParentADP is cast with CType, so it must be Nothing or a
                    ' SunroomWindowSetGridManager. The height is assigned before SyncToAssigned so
                    ' that the parent pushes the new value, and the parent height is then marked
                    ' fixed with reason None.
                    If parentADP IsNot Nothing Then
                        If parentADP.AreAllRowsFixedHeight() = True Then
                            'All of our rows are now fixed in height, so lets make sure we will update the overall height
                            parentADP.Height = Me.Height
                            parentADP.SyncToAssigned()
                            parentADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
                        End If
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Verify that the Width and Height are in proper sync with our assigned dimensions
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetDimension"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        ' The base sync runs first, then the call dimensions are brought into line with the frame
        ' value just synced.
        MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)

        'Handle the "Call Dimensions" not syncing with the Frame Dimensions
        Select Case PropertyName
            Case "Width" 'Verify that the Width matches with our CallWidth Dimension
                ' A window with no "Call Width" dimension is left untouched.
                Dim dimCallWidthSystem As Dimension = AssignedWindow.Dimensions.Item("Call Width")
                If Not dimCallWidthSystem Is Nothing Then
                    Dim dWidth As Single = TargetDimension.Value
                    If dWidth <> dimCallWidthSystem.Value Then
                        ' The update is skipped when the frame width is negative and the call
                        ' width is 0 or -1, treating both as unset. For example, frame -1 with
                        ' call 0 is skipped, while frame 36 with call 0 is updated.
                        Dim bNotBothZero As Boolean = (dWidth < 0) And (dimCallWidthSystem.Value = 0 Or dimCallWidthSystem.Value = -1)

                        If Not bNotBothZero Then
                            'Need to update the callwidth
                            StatusLogging.WriteSimpleLogMessage("<SunroomADPSyncing -> SyncToAssignedDimension> Call Width Dimension ""Call Width"" Updated To Syncronized With Frame Width Dimension ""Frame Width""", "", StatusErrorLevels.Warning)

                            ' The current answer is first reset through the helper. Then the first
                            ' visible answer whose FloatValue equals the frame width is chosen and
                            ' marked as system-answered; if none matches, the dimension keeps the
                            ' state the helper left.
                            SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(dimCallWidthSystem, -99)
                            For Each ans As Answer In dimCallWidthSystem.Answers
                                If ans.Visible Then
                                    ' The comparison is exact with no rounding, so 36 matches 36
                                    ' but not 35.99.
                                    If ans.FloatValue = dWidth Then
                                        dimCallWidthSystem.SetCurrentAnswerAndAnsweredBy(ans, AnsweredBy.System)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If


                    End If
                End If

            Case "Height" 'Verify that the Height matches with our CallHeight Dimension
                Dim dimCallHeightSystem As Dimension = AssignedWindow.Dimensions.Item("Call Height")
                If Not dimCallHeightSystem Is Nothing Then
                    Dim dHeight As Single = TargetDimension.Value
                    If dHeight <> dimCallHeightSystem.Value Then
                        ' Same rule as for width: a negative frame height against a call height of
                        ' 0 or -1 is not synced.
                        Dim bNotBothZero As Boolean = (dHeight < 0) And (dimCallHeightSystem.Value = 0 Or dimCallHeightSystem.Value = -1)
                        If Not bNotBothZero Then
                            'Need to update the callheight
                            StatusLogging.WriteSimpleLogMessage("<SunroomADPSyncing -> SyncToAssignedDimension> Call Height Dimension ""Call Height"" Updated To Syncronized With Frame Height Dimension ""Frame Height""", "", StatusErrorLevels.Warning)
                            ' Resets and searches the same way as for width, using the frame
                            ' height.
                            SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(dimCallHeightSystem, -99)
                            For Each ans As Answer In dimCallHeightSystem.Answers
                                If ans.Visible Then
                                    If ans.FloatValue = dHeight Then
                                        dimCallHeightSystem.SetCurrentAnswerAndAnsweredBy(ans, AnsweredBy.System)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    End If
                End If

        End Select
    End Sub


    ''' <summary>
    ''' The base grid solve, the child recalculations and the recalculated events all happen before
    ''' SyncToAssigned pushes the resulting sizes to the assigned dimensions.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        Me.SyncToAssigned()

    End Sub

#End Region

End Class
