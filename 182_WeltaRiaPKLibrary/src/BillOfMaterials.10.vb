Imports WeltaRia
Imports ZALDETIA.Containers
Imports WeltaRia.WindowValueTools
Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    Private Const qgGLASS As String = "Glass"

    Public Function isThermoThicknessatMinimum(ByVal ow As WeltaRia.Window, ByVal GlassQuestion As String) As Boolean
        'This function verifies that the thickness of the glass selected is the thinnest thickness allowed for
        'the glass box type and size (Thermo windows only)
        'If not, it returns False
        Dim bEnabled As Boolean = True
        Dim gq As WeltaRia.Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, GlassQuestion)
        ' A missing, hidden or unanswered question passes.
        If (gq IsNot Nothing AndAlso gq.Visible AndAlso gq.CurrentAnswer IsNot Nothing) Then
            Dim selValue As Single = gq.CurrentAnswer.FloatValue
            ' 100 marks nothing found, so options of 100 or more never count.
            Dim minValue As Single = 100
            For Each a As WeltaRia.Answer In CType(gq.Answers, ZALDETIA.CommonLibrary.ZALDETIAArrayList3)
                ' Hidden options and the unanswered placeholder must not set the minimum.
                If (a.Visible AndAlso a.BackendName.ToUpper() <> "UNANSWERED") Then
                    If (a.FloatValue < minValue) Then
                        minValue = a.FloatValue
                    End If
                End If
            Next
            ' Still 100 means no offered option below 100 exists, so the check passes. Values are
            ' compared exactly.
            If ((minValue <> selValue) And (minValue <> 100)) Then
                bEnabled = False
            End If
        End If
        Return bEnabled
    End Function
End Class
