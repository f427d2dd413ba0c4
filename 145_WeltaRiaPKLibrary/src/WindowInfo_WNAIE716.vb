' Collects, for one window, the backend names of two "Door Panel" answers ("Executive Panel",
' "Steel Slab Style") and two "Sidelite Panel" answers ("Sidelite Executive Panel", "Steel
' Sidelite Style"). The constructor stores the window and then calls InitQuestions1 for the door
' group and InitQuestions2 for the sidelite group. The two methods share no fields, and each exits
' early if the window is Nothing. In both, questions come from the window's own group first, and
' the parent window's FindQuestion is used per question only when the local lookup returned
' Nothing. Answers are read once, so later edits to the window are not seen.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE716
    Public oWindow As WeltaRia.AWindow
    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
    Public QV2_DoorPanel_ExecutivePanelAnswer As String
    Public Q3_DoorPanel_SteelSlabStyle As WeltaRia.Question
    Public QV3_DoorPanel_SteelSlabStyleAnswer As String
    Public Group4_SidelitePanel As WeltaRia.QuestionGroup
    Public Q5_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
    Public QV5_SidelitePanel_SideliteExecutivePanelAnswer As String
    Public Q6_SidelitePanel_SteelSideliteStyle As WeltaRia.Question
    Public QV6_SidelitePanel_SteelSideliteStyleAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      ' When the "Door Panel" group is absent, both door questions stay Nothing and depend
      ' entirely on the parent fallback.
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
        Q3_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        ' oParentGroup is declared once and passed to both parent lookups in this block.
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_DoorPanel_ExecutivePanel Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oParentGroup, Q2_DoorPanel_ExecutivePanel)
        End If
        If Q3_DoorPanel_SteelSlabStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oParentGroup, Q3_DoorPanel_SteelSlabStyle)
        End If
      End If
      ' Each answer is copied only if its question was found; a question missing everywhere leaves
      ' its answer field Nothing.
      If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
        QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_SteelSlabStyle IsNot Nothing Then
        QV3_DoorPanel_SteelSlabStyleAnswer = Q3_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Group4_SidelitePanel IsNot Nothing Then
        Q5_SidelitePanel_SideliteExecutivePanel = Group4_SidelitePanel.Questions("Sidelite Executive Panel")
        Q6_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions("Steel Sidelite Style")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q5_SidelitePanel_SideliteExecutivePanel Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oParentGroup, Q5_SidelitePanel_SideliteExecutivePanel)
        End If
        If Q6_SidelitePanel_SteelSideliteStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oParentGroup, Q6_SidelitePanel_SteelSideliteStyle)
        End If
      End If
      If Q5_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
        QV5_SidelitePanel_SideliteExecutivePanelAnswer = Q5_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
      End If
      If Q6_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
        QV6_SidelitePanel_SteelSideliteStyleAnswer = Q6_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      ' oWindow must be set before the init calls, since both read it and return early when it is
      ' Nothing.
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

End Class
