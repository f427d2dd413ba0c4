' Caches values read from an AWindow in small per-window helper classes, so later code can read
' plain fields instead of repeating lookups. Each constructor stores the window and then runs its
' init steps in a fixed order. Every init step returns at once when the window is Nothing, which
' leaves each field at its declared default. Questions are looked up by group name and question
' name on the window first, and only those still missing are searched for through the parent
' window. The current answer's backend name is then copied into a matching string field, and
' product type, series and dimension values are copied the same way.
Imports System
Imports System.Math
Imports System.Convert
Imports WeltaRia
Imports WeltaRia.Extensions
Imports ZALDETIA.Shared
Imports WeltaRia.DataAccess
Imports System.Runtime.Remoting

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

  '--------------Hand coded Window Cacheing - BEGIN---------------
  Partial Private Class WindowInfo_WNAIV14

    'other fields
    Public iPType As ProductTypes = 0

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here
    Public CFNotSet_A11I681Cstructural As Boolean = True
    ''' <summary>
    ''' These flags start True on every new instance, because VB runs field initialisers before the
    ''' constructor body and its init steps.
    ''' </summary>
    Public CFNotSet_A11I652Cleft As Boolean = True
    Public CFNotSet_A11I652Cright As Boolean = True
    Public CFNotSet_A11I652Ccenter As Boolean = True

    'Variables for Questions are declared here
    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      ' The window is stored before any init step runs, as in the other helper classes here, whose
      ' init steps all read this field and return early when it is Nothing.
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Color / Finish, Frame and Unit Type question groups and seven answers, with no
  ''' product-type or series fields. For example, a window that has a Frame group but no Unit Type
  ''' group anywhere ends with Group9_UnitType, Q10 and QV10 all Nothing, while the Frame answers
  ''' are filled.
  ''' </summary>
  Private Class WindowInfo_WNAIV467
    ''' <summary>
    ''' Set once by the constructor and read by every init step.
    ''' </summary>
    Public oWindow As AWindow

    'other fields

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here

    'Variables for Questions are declared here
    Public Group1_ColorFinish As QuestionGroup
    ''' <summary>
    ''' Each Question field holds the located question, and the QV string beside it holds that
    ''' question's CurrentAnswerBackendName as it was when the constructor ran. The string stays
    ''' Nothing when the question is found neither on the window nor through its parent.
    ''' </summary>
    Public Q2_ColorFinish_FrameOptionsColor As Question
    Public QV2_ColorFinish_FrameOptionsColorAnswer As String
    Public Q6_ColorFinish_Paint As Question
    Public QV6_ColorFinish_PaintAnswer As String
    Public Q7_ColorFinish_ExteriorPaintColor As Question
    Public QV7_ColorFinish_ExteriorPaintColorAnswer As String
    Public Q8_ColorFinish_ExteriorSlabStandardColor As Question
    Public QV8_ColorFinish_ExteriorSlabStandardColorAnswer As String
    ''' <summary>
    ''' Group fields are filled only by direct lookup on this window. When the questions come from
    ''' the parent window, this field stays Nothing even though its questions are set.
    ''' </summary>
    Public Group3_Frame As QuestionGroup
    Public Q4_Frame_ExteriorFrameMaterial As Question
    Public QV4_Frame_ExteriorFrameMaterialAnswer As String
    Public Q5_Frame_PVCMultipurposemoulding As Question
    Public QV5_Frame_PVCMultipurposemouldingAnswer As String
    Public Group9_UnitType As QuestionGroup
    Public Q10_UnitType_MullingConstructionMethod As Question
    Public QV10_UnitType_MullingConstructionMethodAnswer As String

    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitQuestions1()
      ' The questions are read in three passes: direct lookup in the window's own group, a
      ' parent-window search for whichever questions are still Nothing, and then copying the
      ' answers. The early return leaves a window-less instance with all four questions and
      ' answers at Nothing.
      If oWindow Is Nothing Then
        Return
      End If
      ' When the window has no group by this name, the later null check skips the direct lookups
      ' and all four questions are left for the parent search.
      Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
        Q6_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
        Q7_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
        Q8_ColorFinish_ExteriorSlabStandardColor = Group1_ColorFinish.Questions("Exterior Slab Standard Color")
      End If
      ' The parent search runs only for questions still Nothing, so a question found on this
      ' window is kept over one with the same names on the parent.
      If oWindow.ParentWindow IsNot Nothing Then
        ' A single local receives the group argument for all four searches. Nothing reads it
        ' afterwards, and Group1_ColorFinish is not updated from it.
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oFoundGroup, Q2_ColorFinish_FrameOptionsColor)
        End If
        If Q6_ColorFinish_Paint Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oFoundGroup, Q6_ColorFinish_Paint)
        End If
        If Q7_ColorFinish_ExteriorPaintColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", oFoundGroup, Q7_ColorFinish_ExteriorPaintColor)
        End If
        If Q8_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", oFoundGroup, Q8_ColorFinish_ExteriorSlabStandardColor)
        End If
      End If
      ' Answers are copied only for questions found by either route. For example, if Paint exists
      ' nowhere, QV6 stays Nothing while the other three answers still get their backend names.
      If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
        QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
      End If
      If Q6_ColorFinish_Paint IsNot Nothing Then
        QV6_ColorFinish_PaintAnswer = Q6_ColorFinish_Paint.CurrentAnswerBackendName
      End If
      If Q7_ColorFinish_ExteriorPaintColor IsNot Nothing Then
        QV7_ColorFinish_ExteriorPaintColorAnswer = Q7_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
      End If
      If Q8_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
        QV8_ColorFinish_ExteriorSlabStandardColorAnswer = Q8_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Applies the same three-pass pattern to the Frame group's two questions. It reads no field
    ''' set by InitQuestions1, so the two steps do not depend on each other's results.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      Group3_Frame = oWindow.QuestionGroups("Frame")
      If Group3_Frame IsNot Nothing Then
        Q4_Frame_ExteriorFrameMaterial = Group3_Frame.Questions("Exterior Frame Material")
        Q5_Frame_PVCMultipurposemoulding = Group3_Frame.Questions("PVC Multipurpose moulding")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        ' Each search receives the question field itself, and the null check after this block
        ' decides whether the search filled it.
        If Q4_Frame_ExteriorFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oFoundGroup, Q4_Frame_ExteriorFrameMaterial)
        End If
        If Q5_Frame_PVCMultipurposemoulding Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oFoundGroup, Q5_Frame_PVCMultipurposemoulding)
        End If
      End If
      If Q4_Frame_ExteriorFrameMaterial IsNot Nothing Then
        QV4_Frame_ExteriorFrameMaterialAnswer = Q4_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
      End If
      If Q5_Frame_PVCMultipurposemoulding IsNot Nothing Then
        QV5_Frame_PVCMultipurposemouldingAnswer = Q5_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Reads one question from the Unit Type group. As with every lookup here, the group and
    ''' question texts are passed exactly as written, spacing and slashes included.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitQuestions3()
      If oWindow Is Nothing Then
        Return
      End If
      Group9_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group9_UnitType IsNot Nothing Then
        Q10_UnitType_MullingConstructionMethod = Group9_UnitType.Questions("Mulling Construction Method")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q10_UnitType_MullingConstructionMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oFoundGroup, Q10_UnitType_MullingConstructionMethod)
        End If
      End If
      If Q10_UnitType_MullingConstructionMethod IsNot Nothing Then
        QV10_UnitType_MullingConstructionMethodAnswer = Q10_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Unlike the other classes, this one has no InitOtherFields step, so only the window and its
    ''' question data are cached.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the base product type as text and the Glazing Method answer from the Glass group.
  ''' </summary>
  Private Class WindowInfo_WNAIV801
    Public oWindow As AWindow

    'other fields
    Public sBasePType As String

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here

    'Variables for Questions are declared here
    Public Group1_Glass As QuestionGroup
    Public Q2_Glass_GlazingMethod As Question
    Public QV2_Glass_GlazingMethodAnswer As String

    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      ' Converts the base product type to text once at construction. When the window is Nothing
      ' this line is skipped, so sBasePType stays Nothing rather than holding any text, and
      ' callers comparing it must allow for Nothing.
      sBasePType = oWindow.BaseProductType.ToString()
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' The group is read by the name Glass and the question inside it by Glazing Method. A window
      ' lacking either falls through to the parent search below.
      Group1_Glass = oWindow.QuestionGroups("Glass")
      If Group1_Glass IsNot Nothing Then
        Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q2_Glass_GlazingMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oFoundGroup, Q2_Glass_GlazingMethod)
        End If
      End If
      ' QV2 gets a value only after one of the two lookups has succeeded. Otherwise it keeps its
      ' default of Nothing.
      If Q2_Glass_GlazingMethod IsNot Nothing Then
        QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' InitOtherFields runs before InitQuestions1, but neither reads the other's fields, so either
    ''' order gives the same cache.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the series ID and answers from the Unit Type, Base Color and Color / Finish groups,
  ''' plus two CF flag and value pairs.
  ''' </summary>
  Private Class WindowInfo_WNAIV957
    Public oWindow As AWindow

    'other fields
    Public iSeriesID As Integer

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here
    Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
    ''' <summary>
    ''' No init step in this class assigns the CF pairs. After construction each CFNotSet flag is
    ''' therefore True and each CF value is False.
    ''' </summary>
    Public CF_DoesAssemblyNameContainExteriorRow As Boolean
    Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainInteriorRow As Boolean

    'Variables for Questions are declared here
    Public Group1_UnitType As QuestionGroup
    Public Q2_UnitType_UnitType As Question
    Public QV2_UnitType_UnitTypeAnswer As String
    Public Group3_BaseColor As QuestionGroup
    Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
    Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
    Public Q5_BaseColor_InteriorAluminumBaseColor As Question
    Public QV5_BaseColor_InteriorAluminumBaseColorAnswer As String
    Public Group6_ColorFinish As QuestionGroup
    Public Q7_ColorFinish_GlazingVinylColor As Question
    Public QV7_ColorFinish_GlazingVinylColorAnswer As String

    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      ' iSeriesID keeps the Integer default of 0 when the window is Nothing, so a cache built from
      ' Nothing reports series 0.
      iSeriesID = oWindow.SeriesID
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' The group and the question share the name Unit Type. The first string selects the group in
      ' QuestionGroups, and the second selects the question inside it.
      Group1_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q2_UnitType_UnitType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oFoundGroup, Q2_UnitType_UnitType)
        End If
      End If
      If Q2_UnitType_UnitType IsNot Nothing Then
        QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      ' One group supplies both the exterior and the interior base colour questions. Either one
      ' can still be found separately through the parent if the direct lookup misses it.
      Group3_BaseColor = oWindow.QuestionGroups("Base Color")
      If Group3_BaseColor IsNot Nothing Then
        Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
        Q5_BaseColor_InteriorAluminumBaseColor = Group3_BaseColor.Questions("Interior Aluminum Base Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
        End If
        If Q5_BaseColor_InteriorAluminumBaseColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oFoundGroup, Q5_BaseColor_InteriorAluminumBaseColor)
        End If
      End If
      ' The exterior and interior answers are copied independently, so one can be set while the
      ' other stays Nothing.
      If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
        QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
      End If
      If Q5_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
        QV5_BaseColor_InteriorAluminumBaseColorAnswer = Q5_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions3()
      If oWindow Is Nothing Then
        Return
      End If
      ' The Color / Finish group is read under the same name as in WNAIV467, but here only Glazing
      ' Vinyl Color is taken from it.
      Group6_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      If Group6_ColorFinish IsNot Nothing Then
        Q7_ColorFinish_GlazingVinylColor = Group6_ColorFinish.Questions("Glazing Vinyl Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q7_ColorFinish_GlazingVinylColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Glazing Vinyl Color", oFoundGroup, Q7_ColorFinish_GlazingVinylColor)
        End If
      End If
      If Q7_ColorFinish_GlazingVinylColor IsNot Nothing Then
        QV7_ColorFinish_GlazingVinylColorAnswer = Q7_ColorFinish_GlazingVinylColor.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Runs the four init steps in order. None of them reads another's fields.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
    End Sub

  End Class

  ''' <summary>
  ''' Holds the widest cache in this class: series and product types, four question groups, four
  ''' dimensions and eight CF pairs.
  ''' </summary>
  Private Class WindowInfo_WNAIV774
    Public oWindow As AWindow

    'other fields
    Public iSeriesID As Integer
    ''' <summary>
    ''' Both product-type fields start at 0 and keep that value when the window is Nothing. sPType
    ''' then stays Nothing.
    ''' </summary>
    Public iPType As ProductTypes = 0
    Public iBasePType As ProductTypes = 0
    Public sPType As String

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here
    Public CFNotSet_IsCallWidth8 As Boolean = True
    ''' <summary>
    ''' Within this class no init step assigns any CF pair. After construction every CFNotSet flag
    ''' is True and every CF value is False.
    ''' </summary>
    Public CF_IsCallWidth8 As Boolean
    Public CFNotSet_IsCallWidth82 As Boolean = True
    Public CF_IsCallWidth82 As Boolean
    Public CFNotSet_IsCallWidth12 As Boolean = True
    Public CF_IsCallWidth12 As Boolean
    Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainInteriorRow As Boolean
    Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainExteriorRow As Boolean
    Public CFNotSet_isQuestVisibleGlassGlassThickness As Boolean = True
    Public CF_isQuestVisibleGlassGlassThickness As Boolean
    Public CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness As Boolean = True
    Public CF_isQuestVisibleGlassExteriorPanelGlassThickness As Boolean
    Public CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness As Boolean = True
    Public CF_isQuestVisibleGlassInteriorPanelGlassThickness As Boolean

    'Variables for Questions are declared here
    Public Group5_Glass As QuestionGroup
    Public Q6_Glass_GlazingMethod As Question
    Public QV6_Glass_GlazingMethodAnswer As String
    Public Q7_Glass_ExteriorPanelGlassType As Question
    Public QV7_Glass_ExteriorPanelGlassTypeAnswer As String
    Public Q8_Glass_InteriorPanelGlassType As Question
    Public QV8_Glass_InteriorPanelGlassTypeAnswer As String
    Public Q11_Glass_GlassType As Question
    Public QV11_Glass_GlassTypeAnswer As String
    Public Group9_UnitType As QuestionGroup
    Public Q10_UnitType_ShowAdditionalOptionsInternalOnly As Question
    Public QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
    Public Group12_DoorPanel As QuestionGroup
    Public Q13_DoorPanel_StandardGlazingType As Question
    Public QV13_DoorPanel_StandardGlazingTypeAnswer As String
    Public Group14_SidelitePanel As QuestionGroup
    Public Q15_SidelitePanel_SideliteStandardGlazingType As Question
    Public QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer As String

    'Variables for Pulldowns are declared here

    'Variables for Dimensions
    Public D1_FrameWidthFree As Dimension
    ''' <summary>
    ''' Each dimension value starts at -1, and that value survives when the dimension is not found.
    ''' For example, a window without Call Height leaves DV3 at -1, while DV1 holds the frame width
    ''' if Frame Width exists.
    ''' </summary>
    Public DV1_FrameWidthValue As Single = -1
    Public D2_CallWidthFree As Dimension
    Public DV2_CallWidthValue As Single = -1
    Public D3_CallHeightFree As Dimension
    Public DV3_CallHeightValue As Single = -1
    Public D4_FrameHeightFree As Dimension
    Public DV4_FrameHeightValue As Single = -1

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iSeriesID = oWindow.SeriesID
      iPType = oWindow.ProductType
      iBasePType = oWindow.BaseProductType
      ' iPType and sPType come from two separate reads of ProductType, one kept as the typed value
      ' and one as its text.
      sPType = oWindow.ProductType.ToString()
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' The Glass group supplies four questions here, including Glass Type, which is read last
      ' even though its field number is the highest.
      Group5_Glass = oWindow.QuestionGroups("Glass")
      If Group5_Glass IsNot Nothing Then
        Q6_Glass_GlazingMethod = Group5_Glass.Questions("Glazing Method")
        Q7_Glass_ExteriorPanelGlassType = Group5_Glass.Questions("Exterior Panel Glass Type")
        Q8_Glass_InteriorPanelGlassType = Group5_Glass.Questions("Interior Panel Glass Type")
        Q11_Glass_GlassType = Group5_Glass.Questions("Glass Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        ' Each of the four parent searches runs only for its own question, so a partial direct
        ' lookup still keeps the questions it found.
        If Q6_Glass_GlazingMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oFoundGroup, Q6_Glass_GlazingMethod)
        End If
        If Q7_Glass_ExteriorPanelGlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oFoundGroup, Q7_Glass_ExteriorPanelGlassType)
        End If
        If Q8_Glass_InteriorPanelGlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oFoundGroup, Q8_Glass_InteriorPanelGlassType)
        End If
        If Q11_Glass_GlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oFoundGroup, Q11_Glass_GlassType)
        End If
      End If
      If Q6_Glass_GlazingMethod IsNot Nothing Then
        QV6_Glass_GlazingMethodAnswer = Q6_Glass_GlazingMethod.CurrentAnswerBackendName
      End If
      If Q7_Glass_ExteriorPanelGlassType IsNot Nothing Then
        QV7_Glass_ExteriorPanelGlassTypeAnswer = Q7_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
      End If
      If Q8_Glass_InteriorPanelGlassType IsNot Nothing Then
        QV8_Glass_InteriorPanelGlassTypeAnswer = Q8_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
      End If
      If Q11_Glass_GlassType IsNot Nothing Then
        QV11_Glass_GlassTypeAnswer = Q11_Glass_GlassType.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then
        Return
      End If
      Group9_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group9_UnitType IsNot Nothing Then
        ' The question text contains two spaces before the opening parenthesis. The lookup string
        ' must keep that spacing to match.
        Q10_UnitType_ShowAdditionalOptionsInternalOnly = Group9_UnitType.Questions("Show Additional Options  (Internal Only)")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q10_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oFoundGroup, Q10_UnitType_ShowAdditionalOptionsInternalOnly)
        End If
      End If
      If Q10_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
        QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q10_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions3()
      If oWindow Is Nothing Then
        Return
      End If
      ' The Door Panel and Sidelite Panel steps each read one question and follow the same
      ' window-then-parent order.
      Group12_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group12_DoorPanel IsNot Nothing Then
        Q13_DoorPanel_StandardGlazingType = Group12_DoorPanel.Questions("Standard Glazing Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q13_DoorPanel_StandardGlazingType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oFoundGroup, Q13_DoorPanel_StandardGlazingType)
        End If
      End If
      If Q13_DoorPanel_StandardGlazingType IsNot Nothing Then
        QV13_DoorPanel_StandardGlazingTypeAnswer = Q13_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions4()
      If oWindow Is Nothing Then
        Return
      End If
      Group14_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Group14_SidelitePanel IsNot Nothing Then
        Q15_SidelitePanel_SideliteStandardGlazingType = Group14_SidelitePanel.Questions("Sidelite Standard Glazing Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q15_SidelitePanel_SideliteStandardGlazingType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", oFoundGroup, Q15_SidelitePanel_SideliteStandardGlazingType)
        End If
      End If
      If Q15_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then
        QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q15_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Dimensions are searched on this window only, with no fallback to the parent window as the
    ''' questions have. FindDimension receives the Dimension field, and the null check that follows
    ''' decides whether its Value is copied.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitDimensions()
      If oWindow Is Nothing Then
        Return
      End If
      ' The Frame, Call and Height dimensions are read independently, so a missing one leaves only
      ' its own pair at Nothing and -1.
      oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
      If D1_FrameWidthFree IsNot Nothing Then
        DV1_FrameWidthValue = D1_FrameWidthFree.Value
      End If
      oWindow.FindDimension("Call Width", D2_CallWidthFree)
      If D2_CallWidthFree IsNot Nothing Then
        DV2_CallWidthValue = D2_CallWidthFree.Value
      End If
      oWindow.FindDimension("Call Height", D3_CallHeightFree)
      If D3_CallHeightFree IsNot Nothing Then
        DV3_CallHeightValue = D3_CallHeightFree.Value
      End If
      oWindow.FindDimension("Frame Height", D4_FrameHeightFree)
      If D4_FrameHeightFree IsNot Nothing Then
        DV4_FrameHeightValue = D4_FrameHeightFree.Value
      End If
    End Sub

    ''' <summary>
    ''' InitDimensions runs last, but no step reads fields set by an earlier one, so the order does
    ''' not change the cached values.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitQuestions4()
      InitDimensions()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the series ID, the product type as text and four Glass answers, plus two CF pairs that
  ''' no init step in this class assigns.
  ''' </summary>
  Private Class WindowInfo_WNAIV1135
    Public oWindow As AWindow

    'other fields
    Public iSeriesID As Integer
    Public sPType As String

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here
    Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainExteriorRow As Boolean
    Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainInteriorRow As Boolean

    'Variables for Questions are declared here
    Public Group1_Glass As QuestionGroup
    Public Q2_Glass_GlazingMethod As Question
    Public QV2_Glass_GlazingMethodAnswer As String
    Public Q3_Glass_GlassType As Question
    Public QV3_Glass_GlassTypeAnswer As String
    Public Q4_Glass_ExteriorPanelGlassType As Question
    Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String
    Public Q5_Glass_InteriorPanelGlassType As Question
    Public QV5_Glass_InteriorPanelGlassTypeAnswer As String

    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iSeriesID = oWindow.SeriesID
      ' Only the text form of the product type is kept here. It stays Nothing when the window is
      ' Nothing.
      sPType = oWindow.ProductType.ToString()
    End Sub

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' The same four Glass questions as in WNAIV774 are read, in a different order. Each still
      ' falls back to the parent on its own.
      Group1_Glass = oWindow.QuestionGroups("Glass")
      If Group1_Glass IsNot Nothing Then
        Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
        Q3_Glass_GlassType = Group1_Glass.Questions("Glass Type")
        Q4_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
        Q5_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oFoundGroup As QuestionGroup = Nothing
        If Q2_Glass_GlazingMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oFoundGroup, Q2_Glass_GlazingMethod)
        End If
        If Q3_Glass_GlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oFoundGroup, Q3_Glass_GlassType)
        End If
        If Q4_Glass_ExteriorPanelGlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oFoundGroup, Q4_Glass_ExteriorPanelGlassType)
        End If
        If Q5_Glass_InteriorPanelGlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oFoundGroup, Q5_Glass_InteriorPanelGlassType)
        End If
      End If
      ' Each of the four answers is copied only when its own question was found, so any mix of set
      ' and Nothing answers is possible.
      If Q2_Glass_GlazingMethod IsNot Nothing Then
        QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
      End If
      If Q3_Glass_GlassType IsNot Nothing Then
        QV3_Glass_GlassTypeAnswer = Q3_Glass_GlassType.CurrentAnswerBackendName
      End If
      If Q4_Glass_ExteriorPanelGlassType IsNot Nothing Then
        QV4_Glass_ExteriorPanelGlassTypeAnswer = Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
      End If
      If Q5_Glass_InteriorPanelGlassType IsNot Nothing Then
        QV5_Glass_InteriorPanelGlassTypeAnswer = Q5_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' The constructor stores the window, then runs the product-type step and the question step.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches only the product type of the window.
  ''' </summary>
  Private Class WindowInfo_WNAIV469
    Public oWindow As AWindow

    'other fields
    Public iPType As ProductTypes = 0

    'Variables for Lookup values are declared here
    'Variables for CF values are declared here

    'Variables for Questions are declared here
    'Variables for Pulldowns are declared here

    'Variables for Formulas are declared here

    <JitInPKCaching>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      ' A cache built from Nothing reports 0, the same as a window whose ProductType is 0, so this
      ' field alone cannot tell the two cases apart.
      iPType = oWindow.ProductType
    End Sub

    ''' <summary>
    ''' With just one init step, the only ordering need is that the window is stored first.
    ''' </summary>
    <JitInPKCaching>
    Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
    End Sub

  End Class
  '--------------Hand coded Window Cacheing - END  ---------------

End Class
