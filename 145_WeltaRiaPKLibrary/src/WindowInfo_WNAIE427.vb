' Captures a window's product type, both as the enum value and as its string form, along with the
' backend names of the "Exterior Frame Material" and "Transom Frame Material" answers from the
' "Frame" group. The constructor stores the window, then runs InitOtherFields and InitQuestions1.
' Each of these leaves the fields at their defaults if the window is Nothing. Each question falls
' back to the parent window only when this window's own group lacked it.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE427
    Public oWindow As WeltaRia.AWindow
    Public iPType As WeltaRia.ProductTypes = Nothing
    Public sPType As String
    ''' <summary>
    ''' The NotSet flag starts True while CF_HasOutswingMainWindow starts False; neither is changed
    ''' by the code in this class.
    ''' </summary>
    Public CFNotSet_HasOutswingMainWindow As Boolean = True
    Public CF_HasOutswingMainWindow As Boolean
    Public Group1_Frame As WeltaRia.QuestionGroup
    Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
    Public QV2_Frame_ExteriorFrameMaterialAnswer As String
    Public Q3_Frame_TransomFrameMaterial As WeltaRia.Question
    Public QV3_Frame_TransomFrameMaterialAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iPType = oWindow.ProductType
      ' sPType is the ToString of the same ProductType read above, so for an enum it holds the
      ' member's name rather than its number.
      sPType = oWindow.ProductType.ToString()
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Group1_Frame IsNot Nothing Then
        Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
        Q3_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oParentGroup, Q2_Frame_ExteriorFrameMaterial)
        End If
        If Q3_Frame_TransomFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oParentGroup, Q3_Frame_TransomFrameMaterial)
        End If
      End If
      If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
        QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
      End If
      If Q3_Frame_TransomFrameMaterial IsNot Nothing Then
        QV3_Frame_TransomFrameMaterialAnswer = Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class

End Class
