' Captures, for one window, the backend name of the current answer to the "Drawing Supplied by
' Customer" question in the "Unit Type" group. The constructor stores the window and then runs
' InitQuestions1. InitQuestions1 searches the window's own group first and uses the parent
' window's FindQuestion only when the question was not found locally. The value is read once at
' construction, so later answer changes are not reflected in the field.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAIE1037
    Public oWindow As WeltaRia.AWindow
    Public Group1_UnitType As WeltaRia.QuestionGroup
    Public Q2_UnitType_DrawingSuppliedbyCustomer As WeltaRia.Question
    Public QV2_UnitType_DrawingSuppliedbyCustomerAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        Q2_UnitType_DrawingSuppliedbyCustomer = Group1_UnitType.Questions("Drawing Supplied by Customer")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_UnitType_DrawingSuppliedbyCustomer Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Drawing Supplied by Customer", oParentGroup, Q2_UnitType_DrawingSuppliedbyCustomer)
        End If
      End If
      If Q2_UnitType_DrawingSuppliedbyCustomer IsNot Nothing Then
        QV2_UnitType_DrawingSuppliedbyCustomerAnswer = Q2_UnitType_DrawingSuppliedbyCustomer.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

End Class
