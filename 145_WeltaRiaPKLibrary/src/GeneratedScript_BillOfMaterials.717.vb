' Collects, for one AWindow, the slab-made-to-order and moulding-style questions of its Sidelite
' Panel and Door Panel groups, and copies each one's current backend answer name into a string
' field. The constructor stores the window and then runs InitQuestions1 for the sidelite group and
' InitQuestions2 for the door group. The two methods write separate fields, so their order does
' not matter. Each question is looked up first in the window's own group and then, only if still
' unresolved, on the parent window by the same group and question names. A question that is never
' found leaves both its Question field and its answer string at Nothing.
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIV959
        Public oWindow As AWindow
        Public CFNotSet_IsSlabInTrackPoint As Boolean = True


        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        Public QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
        Public Q5_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV4_DoorPanel_CustomSlabMadeToOrderAnswer As String
        Public Q6_DoorPanel_PrestigeMouldingStyle As Question
        Public QV6_DoorPanel_PrestigeMouldingStyleAnswer As String

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to read, so every group, question and answer field
            ' keeps its default of Nothing.
            If Me.oWindow Is Nothing Then Return


            Me.Group1_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Me.Group1_SidelitePanel IsNot Nothing Then
                ' Whatever the indexer returns is tested for Nothing below, and that test decides
                ' whether the parent window is searched for this question.
                Me.Q2_SidelitePanel_SideliteCustomSlabMadeToOrder = Me.Group1_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
                Me.Q5_SidelitePanel_SidelitePrestigeMouldingStyle = Me.Group1_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
            End If

            ' Only questions still Nothing after the local lookup are sought on the parent window,
            ' so a question found on this window is never replaced by the parent's.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' One scratch variable receives the group from both FindQuestion calls, and its
                ' value is never read afterwards.
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q2_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                    ' The field itself is the argument and is tested again below, so any question
                    ' found on the parent must come back through this argument.
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", questionGroup, Me.Q2_SidelitePanel_SideliteCustomSlabMadeToOrder)
                End If

                If Me.Q5_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", questionGroup, Me.Q5_SidelitePanel_SidelitePrestigeMouldingStyle)
                End If
            End If

            ' The answer is copied only when a question was found. The copy is taken once, so if
            ' the answer changes later, the string field keeps the earlier value while the
            ' Question field still points at the live question.
            If Me.Q2_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then Me.QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Me.Q2_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
            If Me.Q5_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then Me.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Me.Q5_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return


            Me.Group3_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If Me.Group3_DoorPanel IsNot Nothing Then
                Me.Q4_DoorPanel_CustomSlabMadeToOrder = Me.Group3_DoorPanel.Questions("Custom Slab Made To Order")
                Me.Q6_DoorPanel_PrestigeMouldingStyle = Me.Group3_DoorPanel.Questions("Prestige Moulding Style")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q4_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", questionGroup, Me.Q4_DoorPanel_CustomSlabMadeToOrder)
                End If

                If Me.Q6_DoorPanel_PrestigeMouldingStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", questionGroup, Me.Q6_DoorPanel_PrestigeMouldingStyle)
                End If
            End If

            If Me.Q4_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then Me.QV4_DoorPanel_CustomSlabMadeToOrderAnswer = Me.Q4_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            If Me.Q6_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then Me.QV6_DoorPanel_PrestigeMouldingStyleAnswer = Me.Q6_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' oWindow must be assigned before these calls, because each Init method returns at
            ' once when it is Nothing.
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

End Class
