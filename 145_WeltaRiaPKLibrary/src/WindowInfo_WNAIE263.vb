' Gathers a snapshot of a window's inputs: its base product type, seven answer backend names from
' the "Frame", "Screen", "Unit Type", "Door Panel" and "Sidelite Panel" groups, and the door and
' sidelite call widths. The constructor stores the window and then calls, in order,
' InitOtherFields, five InitQuestions methods (one per group) and InitDimensions. These methods
' write separate fields, and each returns early when the window is Nothing. Every question is
' first sought in the window's own group and, only if still Nothing, through the parent window's
' FindQuestion. Dimensions are looked up on the window alone.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE263
    Public oWindow As WeltaRia.AWindow
    ''' <summary>
    ''' Assigning Nothing gives the enum's zero value, which this field keeps if the window is
    ''' Nothing.
    ''' </summary>
    Public iBasePType As WeltaRia.ProductTypes = Nothing
    Public Group1_Frame As WeltaRia.QuestionGroup
    Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
    Public QV2_Frame_ExteriorFrameMaterialAnswer As String
    Public Q3_Frame_PVCMultipurposemoulding As WeltaRia.Question
    Public QV3_Frame_PVCMultipurposemouldingAnswer As String
    Public Q4_Frame_TransomFrameMaterial As WeltaRia.Question
    Public QV4_Frame_TransomFrameMaterialAnswer As String
    Public Group5_Screen As WeltaRia.QuestionGroup
    Public Q6_Screen_ScreenOption As WeltaRia.Question
    Public QV6_Screen_ScreenOptionAnswer As String
    Public Group7_UnitType As WeltaRia.QuestionGroup
    Public Q8_UnitType_DirectSetSideliteOptions As WeltaRia.Question
    Public QV8_UnitType_DirectSetSideliteOptionsAnswer As String
    Public Group10_DoorPanel As WeltaRia.QuestionGroup
    Public Q11_DoorPanel_CustomSlabMadeToOrder As WeltaRia.Question
    Public QV11_DoorPanel_CustomSlabMadeToOrderAnswer As String
    Public Group13_SidelitePanel As WeltaRia.QuestionGroup
    Public Q14_SidelitePanel_SideliteCustomSlabMadeToOrder As WeltaRia.Question
    Public QV14_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
    ''' <summary>
    ''' DV9 and DV12 start at -1 and keep that value when the matching dimension field is still
    ''' Nothing after FindDimension.
    ''' </summary>
    Public D9_DoorCallWidthFree As WeltaRia.Dimension
    Public DV9_DoorCallWidthValue As Single = -1
    Public D12_SideliteCallWidthFree As WeltaRia.Dimension
    Public DV12_SideliteCallWidthValue As Single = -1

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iBasePType = oWindow.BaseProductType
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' If the window has no "Frame" group, all three Frame questions stay Nothing here and are
      ' left to the parent lookup below.
      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Group1_Frame IsNot Nothing Then
        Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
        Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
        Q4_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
      End If
      ' The parent is consulted per question: a window that holds "Exterior Frame Material"
      ' locally but lacks "Transom Frame Material" takes the first from itself and only the second
      ' from the parent.
      If oWindow.ParentWindow IsNot Nothing Then
        ' The same oParentGroup is handed to all three lookups in this block without being reset
        ' between them.
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oParentGroup, Q2_Frame_ExteriorFrameMaterial)
        End If
        If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oParentGroup, Q3_Frame_PVCMultipurposemoulding)
        End If
        If Q4_Frame_TransomFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oParentGroup, Q4_Frame_TransomFrameMaterial)
        End If
      End If
      ' An answer field is written only when its question was found; otherwise it keeps its
      ' initial Nothing.
      If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
        QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
      End If
      If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then
        QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
      End If
      If Q4_Frame_TransomFrameMaterial IsNot Nothing Then
        QV4_Frame_TransomFrameMaterialAnswer = Q4_Frame_TransomFrameMaterial.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      ' Same local-then-parent pattern as InitQuestions1, applied to the single "Screen Option"
      ' question.
      Group5_Screen = oWindow.QuestionGroups("Screen")
      If Group5_Screen IsNot Nothing Then
        Q6_Screen_ScreenOption = Group5_Screen.Questions("Screen Option")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q6_Screen_ScreenOption Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oParentGroup, Q6_Screen_ScreenOption)
        End If
      End If
      If Q6_Screen_ScreenOption IsNot Nothing Then
        QV6_Screen_ScreenOptionAnswer = Q6_Screen_ScreenOption.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions3()
      If oWindow Is Nothing Then
        Return
      End If
      Group7_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group7_UnitType IsNot Nothing Then
        Q8_UnitType_DirectSetSideliteOptions = Group7_UnitType.Questions("Direct Set Sidelite Options")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q8_UnitType_DirectSetSideliteOptions Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oParentGroup, Q8_UnitType_DirectSetSideliteOptions)
        End If
      End If
      If Q8_UnitType_DirectSetSideliteOptions IsNot Nothing Then
        QV8_UnitType_DirectSetSideliteOptionsAnswer = Q8_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions4()
      If oWindow Is Nothing Then
        Return
      End If
      Group10_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group10_DoorPanel IsNot Nothing Then
        Q11_DoorPanel_CustomSlabMadeToOrder = Group10_DoorPanel.Questions("Custom Slab Made To Order")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q11_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", oParentGroup, Q11_DoorPanel_CustomSlabMadeToOrder)
        End If
      End If
      If Q11_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
        QV11_DoorPanel_CustomSlabMadeToOrderAnswer = Q11_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions5()
      If oWindow Is Nothing Then
        Return
      End If
      ' If the question is found neither in this window's "Sidelite Panel" group nor through the
      ' parent, QV14 stays Nothing.
      Group13_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Group13_SidelitePanel IsNot Nothing Then
        Q14_SidelitePanel_SideliteCustomSlabMadeToOrder = Group13_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q14_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", oParentGroup, Q14_SidelitePanel_SideliteCustomSlabMadeToOrder)
        End If
      End If
      If Q14_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
        QV14_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q14_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitDimensions()
      ' Unlike the question lookups, dimensions have no parent fallback, so a dimension that is
      ' absent from this window leaves its DV field at -1.
      If oWindow Is Nothing Then
        Return
      End If
      ' The null check below decides the result. For example, if the door call width dimension is
      ' filled in with Value 36, DV9 becomes 36; if the field is still Nothing, DV9 remains -1.
      oWindow.FindDimension("Door Call Width", D9_DoorCallWidthFree)
      If D9_DoorCallWidthFree IsNot Nothing Then
        DV9_DoorCallWidthValue = D9_DoorCallWidthFree.Value
      End If
      oWindow.FindDimension("Sidelite Call Width", D12_SideliteCallWidthFree)
      If D12_SideliteCallWidthFree IsNot Nothing Then
        DV12_SideliteCallWidthValue = D12_SideliteCallWidthFree.Value
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      ' The window is stored first because every Init method reads oWindow and returns early if it
      ' is Nothing.
      Me.oWindow = oWindow
      ' The calls below write separate fields, so their order only requires that all of them
      ' follow the assignment above.
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitQuestions4()
      InitQuestions5()
      InitDimensions()
    End Sub
  End Class

End Class
