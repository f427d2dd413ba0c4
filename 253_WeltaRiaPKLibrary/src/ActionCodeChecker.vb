' Decides whether an action code is active by finding a windowset, given directly or through the
' window's parent, and asking that windowset's data access layer.
Option Explicit On
Option Strict On
Option Infer On

Public Class ActionCodeChecker
    Public Shared Function IsActionCodeActive(ByVal actionCode As String, ByVal sourceWindow As AWindow, _
                                              ByVal sourceWindowset As AWindowset) As Boolean

        Dim wsetToCheck As AWindowset = sourceWindowset
        If wsetToCheck Is Nothing AndAlso Not sourceWindow Is Nothing Then
            wsetToCheck = sourceWindow.ParentWindowset
        End If
        ' Returns False without asking anything when no windowset could be found.
        Return Not wsetToCheck Is Nothing AndAlso wsetToCheck.DataAccess.IsActionCodeActive(sourceWindowset, sourceWindow, actionCode)
    End Function
End Class
