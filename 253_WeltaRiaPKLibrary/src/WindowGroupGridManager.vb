''' <summary>
''' Keeps a grid manager aligned with an assigned window group. The group's GrowSize flag maps to
''' the GrowSize or KeepSize sizing method in both directions. The row count is pulled from the
''' group as one row per window set plus one per mull, each row given an equal percentage, and this
''' class has no case that pushes it back.
''' </summary>
Public Class WindowGroupGridManager
    Inherits AADPGridManager

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        Select Case AssignedType
            Case ADPAssignedItemTypes.WindowGroup
                ' Both bindings are registered only for window-group assignments; the stored
                ' values are read at reset time.
                PropertyToOther.Add("SizingMethod", AssignedWindowGroup.GrowSize)
                PropertyToOther.Add("RowCount", AssignedWindowGroup.WindowSets.Count)
        End Select
    End Sub

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName
            Case "SizingMethod"
                ' Sizing methods other than these two leave the group's flag untouched.
                Select Case SizingMethod
                    Case ADPGridSizingMethods.KeepSize
                        AssignedWindowGroup.GrowSize = False
                    Case ADPGridSizingMethods.GrowSize
                        AssignedWindowGroup.GrowSize = True
                End Select
        End Select
    End Sub


    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName
            Case "SizingMethod"
                If AssignedWindowGroup.GrowSize Then
                    SizingMethod = ADPGridSizingMethods.GrowSize
                Else
                    SizingMethod = ADPGridSizingMethods.KeepSize
                End If
            Case "RowCount"
                ' For example, 3 window sets and 2 mulls give 5 rows of 0.2 each.
                RowCount = AssignedWindowGroup.WindowSets.Count + AssignedWindowGroup.mulls.Count
                For Each orw In RowDefinitions
                    orw.SizingMethod = ADPGridManagerRowSizingMethods.Percentage
                    orw.Value = 1 / RowCount
                Next
        End Select
    End Sub


    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True
        Select Case PropertyName
            Case "SizingMethod"
                ' A sync is needed whenever the sizing method disagrees with the flag, or when the
                ' row count differs from window sets plus mulls.
                If AssignedWindowGroup.GrowSize Then
                    If SizingMethod <> ADPGridSizingMethods.GrowSize Then Return True
                Else
                    If SizingMethod <> ADPGridSizingMethods.KeepSize Then Return True
                End If
            Case "RowCount"
                If AssignedWindowGroup.WindowSets.Count + AssignedWindowGroup.mulls.Count <> RowCount Then Return True
        End Select
        Return False
    End Function
End Class
