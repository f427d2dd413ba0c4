' Reads a window's product type, the backend name of its "Steel Slab Style" answer in the "Door
' Panel" group, and the backend name of its "Steel Sidelite Style" answer in the "Sidelite Panel"
' group. The constructor stores the window and runs InitOtherFields, InitQuestions1 and
' InitQuestions2 in turn; each returns at once if the window is Nothing. Each question is taken
' from the window's own group if it exists there. It is looked up through the parent window only
' when that first attempt left it Nothing.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE669
    Public oWindow As WeltaRia.AWindow
    ''' <summary>
    ''' Initialised to Nothing, the enum's zero value, which it keeps when the window is Nothing.
    ''' </summary>
    Public iPType As WeltaRia.ProductTypes = Nothing
    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_SteelSlabStyle As WeltaRia.Question
    Public QV2_DoorPanel_SteelSlabStyleAnswer As String
    Public Group3_SidelitePanel As WeltaRia.QuestionGroup
    Public Q4_SidelitePanel_SteelSideliteStyle As WeltaRia.Question
    Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iPType = oWindow.ProductType
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
      End If
      ' The parent lookup runs only when a parent exists and the local search failed; a missing
      ' group and a missing question are treated alike.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oParentGroup, Q2_DoorPanel_SteelSlabStyle)
        End If
      End If
      If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
        QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Group3_SidelitePanel IsNot Nothing Then
        Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oParentGroup, Q4_SidelitePanel_SteelSideliteStyle)
        End If
      End If
      If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
        QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

End Class
