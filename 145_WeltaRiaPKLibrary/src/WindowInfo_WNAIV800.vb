' Collects, for one AWindow, its series ID, the Glass Type answer (falling back to the parent
' window when the window's own Glass group lacks the question) and the numeric Call Height value.
' The constructor stores the window and then calls InitOtherFields, InitQuestions1 and
' InitDimensions.
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Private Class WindowInfo_WNAIV800
        Public oWindow As AWindow
        Public iSeriesID As Integer = Nothing


        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String

        Public D3_CallHeightFree As Dimension
        ''' <summary>
        ''' -1 stays when there is no window or no Call Height dimension.
        ''' </summary>
        Public DV3_CallHeightValue As Single = -1


        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return


            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return


            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            If Me.Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q2_Glass_GlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", questionGroup, Me.Q2_Glass_GlassType)
                End If
            End If

            If Me.Q2_Glass_GlassType IsNot Nothing Then Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Return


            Me.oWindow.FindDimension("Call Height", Me.D3_CallHeightFree)
            ' For example, a Call Height with Value 80 gives 80. If the dimension is not found,
            ' the value remains -1.
            If Me.D3_CallHeightFree IsNot Nothing Then Me.DV3_CallHeightValue = Me.D3_CallHeightFree.Value
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Each initialiser returns at once if oWindow is Nothing, so the assignment above must
            ' come first.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitDimensions()
        End Sub
    End Class

End Class
