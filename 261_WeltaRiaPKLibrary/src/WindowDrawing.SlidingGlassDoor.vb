' The sliding glass door's proportion parameters that GetProportionParameters (WindowDrawing.vb) calls, matching the
' two-panel proportions of NonCS_DrawingLogic.19.
Partial Public Class WindowDrawing
    ''' <summary>
    ''' A sliding glass door's two panels meet at the middle of the frame: the proportion is half the frame width, and
    ''' each panel's glass stands half the gap between the glasses off the interlock.
    ''' </summary>
    Private Sub CalculateSlidingGlassDoorPropotionParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim dGlassGap As Single = 0
        If DrawingInfo.Parameters.Contains("Distance Between Glass") Then
            dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Glass", -1)
        ElseIf DrawingInfo.Parameters.Contains("Glass Operating Interlock Offset from Glass") And DrawingInfo.Parameters.Contains("Glass Fixed Interlock Offset from Glass") Then
            dGlassGap = DrawingInfo.Parameters.GetFloatValue("Glass Operating Interlock Offset from Glass", -1) + DrawingInfo.Parameters.GetFloatValue("Glass Fixed Interlock Offset from Glass", -1)
        End If

        DrawingInfo.Parameters.Add("Proportion", window.Width / 2)
        DrawingInfo.Parameters.Add("Proportion Type", Replace(DrawingProportionTypes.Non_Divided_Glass_Width.ToString, "_", " "))
        For Each offsetName As String In New String() {"Glass Operating Interlock Offset", "Glass Fixed Interlock Offset"}
            If DrawingInfo.Parameters.Contains(offsetName) Then
                DrawingInfo.Parameters.SetValue(offsetName, dGlassGap / 2)
            Else
                DrawingInfo.Parameters.Add(offsetName, dGlassGap / 2)
            End If
        Next
    End Sub
End Class
