' Caches the Frame "Sill Type" question of one window and its current answer backend name. The
' constructor stores the window and calls InitQuestions1. InitQuestions1 tries the window's Frame
' group, searches the parent window when that gives nothing, then copies the answer.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Class WindowInfo_WNPIV803

#Region "Storage for block WNPIV803 of 'bom_assign_params'"

        Public oWindow As AWindow

        ' QG Frame in Q Group 1
        Public Group1_Frame As QuestionGroup
        ' Q Sill Type in Q Group 1
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

#End Region

#Region "Init routines for block WNPIV803 of 'bom_assign_params'"

#Region "Init routines for question group Frame"

        'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummy_group As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummy_group, Q2_Frame_SillType)
                End If
            End If

            ' QV2_Frame_SillTypeAnswer stays Nothing if neither the window nor its parent has the
            ' question.
            If Q2_Frame_SillType IsNot Nothing Then QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
        End Sub
#End Region


        <JitInPKCaching()> Public Sub New(
           ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()
        End Sub

#End Region

    End Class

End Class
