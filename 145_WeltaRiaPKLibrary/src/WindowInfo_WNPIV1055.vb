' Caches the Frame group of one window, three of that group's questions, and each question's
' current answer backend name, so later code can read plain fields. The constructor stores the
' window and then calls InitQuestions1. InitQuestions1 looks each question up in the window's own
' group first and falls back to the parent window for any question still missing. Only after both
' lookups does it copy the answers.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNPIV1055

#Region "Storage for block WNPIV1055 of 'bom_assign_params'"

    Public oWindow As AWindow

    ' CAD_SW CFNotSet
    Public CFNotSet_AcI45C2p As Boolean = True
    ''' <summary>
    ''' Each CF_ field starts False, and its CFNotSet_ partner starts True. The constructor path in
    ''' this class changes neither.
    ''' </summary>
    Public CF_AcI45C2p As Boolean
    Public CFNotSet_AcI45C1p As Boolean = True
    Public CF_AcI45C1p As Boolean
    Public CFNotSet_A11I482Cas As Boolean = True
    Public CF_A11I482Cas As Boolean
    Public CFNotSet_A11I483Cas As Boolean = True
    Public CF_A11I483Cas As Boolean

    ' QG Frame in Q Group 1
    Public Group1_Frame As QuestionGroup
    ' Q Jamb Width in Q Group 1
    Public Q2_Frame_JambWidth As Question
    Public QV2_Frame_JambWidthAnswer As String
    ' Q Other Jamb Extension Width in Q Group 1
    Public Q3_Frame_OtherJambExtensionWidth As Question
    Public QV3_Frame_OtherJambExtensionWidthAnswer As String
    ' Q PVC Multipurpose moulding in Q Group 1
    Public Q4_Frame_PVCMultipurposemoulding As Question
    Public QV4_Frame_PVCMultipurposemouldingAnswer As String

#End Region

#Region "Init routines for block WNPIV1055 of 'bom_assign_params'"

#Region "Init routines for question group Frame"

    'InitQuestions1
    <JitInPKCaching()> Private Sub InitQuestions1()
      ' A Nothing window leaves every group, question and answer field at Nothing.
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups.Item("Frame")
      If Group1_Frame IsNot Nothing Then
        Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
        Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions.Item("Other Jamb Extension Width")
        Q4_Frame_PVCMultipurposemoulding = Group1_Frame.Questions.Item("PVC Multipurpose moulding")
      End If

      ' Only questions the local group did not supply are searched on the parent, by group and
      ' question name. dummy_group receives the group argument and is not read afterwards.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim dummy_group As QuestionGroup = Nothing
        If Q2_Frame_JambWidth Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", dummy_group, Q2_Frame_JambWidth)
        End If
        If Q3_Frame_OtherJambExtensionWidth Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", dummy_group, Q3_Frame_OtherJambExtensionWidth)
        End If
        If Q4_Frame_PVCMultipurposemoulding Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummy_group, Q4_Frame_PVCMultipurposemoulding)
        End If
      End If

      ' Answers are copied after both lookups, so a question found only on the parent still fills
      ' its answer. A question found nowhere leaves its answer Nothing.
      If Q2_Frame_JambWidth IsNot Nothing Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
      If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
      If Q4_Frame_PVCMultipurposemoulding IsNot Nothing Then QV4_Frame_PVCMultipurposemouldingAnswer = Q4_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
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
