' Records a window's base product type and product configuration, plus the backend name of its
' "Mulling Construction Method" answer in the "Unit Type" group. Both methods return early when
' oWindow is Nothing, so oWindow must be assigned before either runs or the fields keep their
' defaults. The question is taken from the window's own group when present, and otherwise sought
' through the parent window.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAIE265
    Public oWindow As WeltaRia.AWindow
    Public iBasePType As WeltaRia.ProductTypes
    Public iPConf As WeltaRia.ProductConfigurations
    Public CF_A11I706C1 As Boolean
    Public Group1_UnitType As WeltaRia.QuestionGroup
    Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
    Public QV2_UnitType_MullingConstructionMethodAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iBasePType = oWindow.BaseProductType
      iPConf = oWindow.ProductConfiguration
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_UnitType_MullingConstructionMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oParentGroup, Q2_UnitType_MullingConstructionMethod)
        End If
      End If
      ' QV2 stays Nothing when neither the local lookup nor the parent lookup produced the
      ' question.
      If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
        QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
      End If
    End Sub
  End Class

End Class
