' Builds small snapshot objects that copy configuration answers out of an AWindow so the rest of
' the class can read them as plain fields. Each nested class gets a window in its constructor. It
' stores the window, then runs a fixed series of Init methods. Each Init method looks up one named
' question group and its questions on the window itself, then falls back to the parent window for
' any question still missing, and finally stores each found question's current backend answer name
' as a string. Some of the classes also copy the series ID and product-type values from the
' window. The lookup results and answers are captured once, during construction.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
 Inherits NonCS_BillOfMaterials


 Partial Private Class WindowInfo_WNAIV31

  ''' <summary>
  ''' Resolves the eleven questions of the "Color / Finish" group and caches their answers, in three
  ''' passes: the window's own group, then the parent window, then reading the answers. The numeric
  ''' prefixes skip 5, 6 and 10 because the Unit Type group and its questions in InitQuestions2 use
  ''' those numbers, so the numbering runs across groups and not within each one.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions1()
   ' With no window there is nothing to read, so every field this method would set keeps the value
   ' it already had.
   If oWindow Is Nothing Then Return

   ' First pass, the window's own group. If the window has no such group, this block is skipped,
   ' every question below stays Nothing, and each one is handed to the parent pass.
   Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
   If Not Group1_ColorFinish Is Nothing Then
    Q2_ColorFinish_Color = Group1_ColorFinish.Questions("Color")
    Q3_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
    Q4_ColorFinish_ExteriorSlabStandardColor = Group1_ColorFinish.Questions("Exterior Slab Standard Color")
    Q7_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
    Q8_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
    Q9_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
    Q11_ColorFinish_ExteriorFiberglassSlabPainting = Group1_ColorFinish.Questions("Exterior Fiberglass Slab Painting")
    Q12_ColorFinish_Stain = Group1_ColorFinish.Questions("Stain")
    Q13_ColorFinish_Stainingmode = Group1_ColorFinish.Questions("Staining mode")
    Q14_ColorFinish_ExteriorStainColor = Group1_ColorFinish.Questions("Exterior Stain Color")
    Q15_ColorFinish_FactoryStainColor = Group1_ColorFinish.Questions("Factory Stain Color")
   End If

   ' Second pass. It runs only for questions the first pass left Nothing, so a question found on
   ' this window always wins over the parent's. Example: if this window's group has "Paint" but
   ' lacks "Stain", Q3 keeps the local question and only "Stain" is searched for on the parent.
   ' Without a parent window, missing questions simply stay Nothing.
   If Not oWindow.ParentWindow Is Nothing Then
    ' FindQuestion also takes a group argument. This local receives that argument and is then
    ' discarded, because only the question field is kept.
    Dim Ignore As QuestionGroup = Nothing
    If Q2_ColorFinish_Color Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Color" , Ignore, Q2_ColorFinish_Color)
    If Q3_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint" , Ignore, Q3_ColorFinish_Paint)
    If Q4_ColorFinish_ExteriorSlabStandardColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Slab Standard Color" , Ignore, Q4_ColorFinish_ExteriorSlabStandardColor)
    If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint Color" , Ignore, Q7_ColorFinish_PaintColor)
    If Q8_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Paint Color" , Ignore, Q8_ColorFinish_ExteriorPaintColor)
    If Q9_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Color" , Ignore, Q9_ColorFinish_ExteriorColor)
    If Q11_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Fiberglass Slab Painting" , Ignore, Q11_ColorFinish_ExteriorFiberglassSlabPainting)
    If Q12_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Stain" , Ignore, Q12_ColorFinish_Stain)
    If Q13_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Staining mode" , Ignore, Q13_ColorFinish_Stainingmode)
    If Q14_ColorFinish_ExteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Stain Color" , Ignore, Q14_ColorFinish_ExteriorStainColor)
    If Q15_ColorFinish_FactoryStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Factory Stain Color" , Ignore, Q15_ColorFinish_FactoryStainColor)
   End If

   ' Third pass, which copies each found question's CurrentAnswerBackendName into its QV field.
   ' The value is read only here, so a later answer change on the question does not reach the QV
   ' field. A question found in neither window leaves its QV field untouched, which is Nothing on
   ' a new object.
   If Not Q2_ColorFinish_Color Is Nothing Then QV2_ColorFinish_ColorAnswer = Q2_ColorFinish_Color.CurrentAnswerBackendName
   If Not Q3_ColorFinish_Paint Is Nothing Then QV3_ColorFinish_PaintAnswer = Q3_ColorFinish_Paint.CurrentAnswerBackendName
   If Not Q4_ColorFinish_ExteriorSlabStandardColor Is Nothing Then QV4_ColorFinish_ExteriorSlabStandardColorAnswer = Q4_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
   If Not Q7_ColorFinish_PaintColor Is Nothing Then QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
   If Not Q8_ColorFinish_ExteriorPaintColor Is Nothing Then QV8_ColorFinish_ExteriorPaintColorAnswer = Q8_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
   If Not Q9_ColorFinish_ExteriorColor Is Nothing Then QV9_ColorFinish_ExteriorColorAnswer = Q9_ColorFinish_ExteriorColor.CurrentAnswerBackendName
   If Not Q11_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then QV11_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q11_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
   If Not Q12_ColorFinish_Stain Is Nothing Then QV12_ColorFinish_StainAnswer = Q12_ColorFinish_Stain.CurrentAnswerBackendName
   If Not Q13_ColorFinish_Stainingmode Is Nothing Then QV13_ColorFinish_StainingmodeAnswer = Q13_ColorFinish_Stainingmode.CurrentAnswerBackendName
   If Not Q14_ColorFinish_ExteriorStainColor Is Nothing Then QV14_ColorFinish_ExteriorStainColorAnswer = Q14_ColorFinish_ExteriorStainColor.CurrentAnswerBackendName
   If Not Q15_ColorFinish_FactoryStainColor Is Nothing Then QV15_ColorFinish_FactoryStainColorAnswer = Q15_ColorFinish_FactoryStainColor.CurrentAnswerBackendName
  End Sub
  ''' <summary>
  ''' Same three-pass lookup for the two Unit Type questions. The parent fallback is needed whenever
  ''' this window lacks the group or either question.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions2()
   If oWindow Is Nothing Then Return

   Group5_UnitType = oWindow.QuestionGroups("Unit Type")
   If Not Group5_UnitType Is Nothing Then
    Q6_UnitType_SlabMaterial = Group5_UnitType.Questions("Slab Material")
    Q10_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions("Direct Set Sidelite Options")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q6_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type" , "Slab Material" , Ignore, Q6_UnitType_SlabMaterial)
    If Q10_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type" , "Direct Set Sidelite Options" , Ignore, Q10_UnitType_DirectSetSideliteOptions)
   End If

   If Not Q6_UnitType_SlabMaterial Is Nothing Then QV6_UnitType_SlabMaterialAnswer = Q6_UnitType_SlabMaterial.CurrentAnswerBackendName
   If Not Q10_UnitType_DirectSetSideliteOptions Is Nothing Then QV10_UnitType_DirectSetSideliteOptionsAnswer = Q10_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
  End Sub
  ''' <summary>
  ''' Starts as the ProductTypes value 0. Visual Basic runs field initializers before the
  ''' constructor body, so any assignment made during construction replaces this value instead of
  ''' being overwritten by it.
  ''' </summary>
  Public iPType As ProductTypes = CType(0, ProductTypes)

  ''' <summary>
  ''' oWindow has to be assigned before the Init calls, because each of them returns immediately
  ''' when it is Nothing. Passing Nothing therefore produces an object whose fields all keep their
  ''' initial values.
  ''' </summary>
  <JitInPKCaching()> _
  Public Sub New(ByVal oWindow As AWindow)
   Me.oWindow = oWindow
   InitOtherFields()
   InitQuestions1()
   InitQuestions2()
  End Sub
 End Class

 ''' <summary>
 ''' Caches one Unit Type question and two Frame questions, plus their backend answer names, using
 ''' the same local-then-parent lookup as the other classes. Unlike them, it copies no series ID or
 ''' product type.
 ''' </summary>
 Private Class WindowInfo_WNAIV538
  ''' <summary>
  ''' The window every lookup starts from. The constructor sets it before any Init method runs.
  ''' </summary>
  Public oWindow As AWindow
  ''' <summary>
  ''' Each Q field holds the question found on this window or on its parent, or Nothing. The QV
  ''' field next to it holds that question's backend answer name, captured at construction, or
  ''' Nothing when the question was found on neither window.
  ''' </summary>
  Public Group1_UnitType As QuestionGroup
  Public Q2_UnitType_MullingConstructionMethod As [Question]
  Public QV2_UnitType_MullingConstructionMethodAnswer As String

  ''' <summary>
  ''' Finds the Mulling Construction Method question in the Unit Type group, falling back to the
  ''' parent window, and caches its answer name.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions1()
   If oWindow Is Nothing Then Return

   Group1_UnitType = oWindow.QuestionGroups("Unit Type")
   If Not Group1_UnitType Is Nothing Then
    Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
   End If

   ' The parent search runs only when the local group is missing or lacks the question, so a local
   ' question is never replaced.
   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type" , "Mulling Construction Method" , Ignore, Q2_UnitType_MullingConstructionMethod)
   End If

   If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
  End Sub
  Public Group3_Frame As QuestionGroup
  Public Q4_Frame_FrameThickness As [Question]
  Public QV4_Frame_FrameThicknessAnswer As String
  Public Q5_Frame_WoodExtensionType As [Question]
  Public QV5_Frame_WoodExtensionTypeAnswer As String

  ''' <summary>
  ''' Same lookup for the Frame group's Frame Thickness and Wood Extension Type. Each question falls
  ''' back to the parent on its own, so one can come from this window and the other from the parent.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions2()
   If oWindow Is Nothing Then Return

   Group3_Frame = oWindow.QuestionGroups("Frame")
   If Not Group3_Frame Is Nothing Then
    Q4_Frame_FrameThickness = Group3_Frame.Questions("Frame Thickness")
    Q5_Frame_WoodExtensionType = Group3_Frame.Questions("Wood Extension Type")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q4_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame" , "Frame Thickness" , Ignore, Q4_Frame_FrameThickness)
    If Q5_Frame_WoodExtensionType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame" , "Wood Extension Type" , Ignore, Q5_Frame_WoodExtensionType)
   End If

   If Not Q4_Frame_FrameThickness Is Nothing Then QV4_Frame_FrameThicknessAnswer = Q4_Frame_FrameThickness.CurrentAnswerBackendName
   If Not Q5_Frame_WoodExtensionType Is Nothing Then QV5_Frame_WoodExtensionTypeAnswer = Q5_Frame_WoodExtensionType.CurrentAnswerBackendName
  End Sub

  ''' <summary>
  ''' Stores the window and then fills both groups. The two Init methods read different groups and
  ''' write different fields, so their order does not change the result.
  ''' </summary>
  <JitInPKCaching()> _
  Public Sub New(ByVal oWindow As AWindow)
   Me.oWindow = oWindow
   InitQuestions1()
   InitQuestions2()
  End Sub
 End Class

 ''' <summary>
 ''' Caches series ID, product type and base product type, plus questions from four groups: Color /
 ''' Finish, Unit Type, Frame and Base Color. Each group uses the local-then-parent lookup. The
 ''' class also declares two pairs of a flag and a value, each flag starting True.
 ''' </summary>
 Private Class WindowInfo_WNAIV30
  Public oWindow As AWindow

  ''' <summary>
  ''' Copies three window properties. The base product type is stored as its ToString text, not as
  ''' the original value.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitOtherFields()
   If oWindow Is Nothing Then Return

   Me.iSeriesID = oWindow.SeriesID
   Me.iPType = oWindow.ProductType
   Me.sBasePType = oWindow.BaseProductType.ToString()
  End Sub
  Public iSeriesID As Integer
  ''' <summary>
  ''' Starts at the ProductTypes value 0, which InitOtherFields replaces whenever a window is
  ''' supplied.
  ''' </summary>
  Public iPType As ProductTypes = CType(0, ProductTypes)
  Public sBasePType As String

  ''' <summary>
  ''' Resolves the eight Color / Finish questions, including both interior and exterior paint and
  ''' color. Numbers 3, 4, 6 and 7 are missing from this list because the Unit Type and Frame groups
  ''' use them in the next two Init methods.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions1()
   If oWindow Is Nothing Then Return

   Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
   If Not Group1_ColorFinish Is Nothing Then
    Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
    Q5_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
    Q8_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
    Q9_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
    Q10_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
    Q11_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions("Exterior Frame Paint Colors")
    Q12_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions("Interior Paint Color")
    Q13_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
   End If

   ' Only questions still Nothing after the local pass are looked up on the parent, so the result
   ' can mix local and parent questions within the same group.
   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint" , Ignore, Q2_ColorFinish_Paint)
    If Q5_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Frame Options Color" , Ignore, Q5_ColorFinish_FrameOptionsColor)
    If Q8_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint Color" , Ignore, Q8_ColorFinish_PaintColor)
    If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Paint Color" , Ignore, Q9_ColorFinish_ExteriorPaintColor)
    If Q10_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Color" , Ignore, Q10_ColorFinish_ExteriorColor)
    If Q11_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Frame Paint Colors" , Ignore, Q11_ColorFinish_ExteriorFramePaintColors)
    If Q12_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Interior Paint Color" , Ignore, Q12_ColorFinish_InteriorPaintColor)
    If Q13_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Interior Color" , Ignore, Q13_ColorFinish_InteriorColor)
   End If

   ' The answer names are copied once here. A question missing from both windows leaves its QV
   ' field Nothing.
   If Not Q2_ColorFinish_Paint Is Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
   If Not Q5_ColorFinish_FrameOptionsColor Is Nothing Then QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
   If Not Q8_ColorFinish_PaintColor Is Nothing Then QV8_ColorFinish_PaintColorAnswer = Q8_ColorFinish_PaintColor.CurrentAnswerBackendName
   If Not Q9_ColorFinish_ExteriorPaintColor Is Nothing Then QV9_ColorFinish_ExteriorPaintColorAnswer = Q9_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
   If Not Q10_ColorFinish_ExteriorColor Is Nothing Then QV10_ColorFinish_ExteriorColorAnswer = Q10_ColorFinish_ExteriorColor.CurrentAnswerBackendName
   If Not Q11_ColorFinish_ExteriorFramePaintColors Is Nothing Then QV11_ColorFinish_ExteriorFramePaintColorsAnswer = Q11_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
   If Not Q12_ColorFinish_InteriorPaintColor Is Nothing Then QV12_ColorFinish_InteriorPaintColorAnswer = Q12_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
   If Not Q13_ColorFinish_InteriorColor Is Nothing Then QV13_ColorFinish_InteriorColorAnswer = Q13_ColorFinish_InteriorColor.CurrentAnswerBackendName
  End Sub
  Public Group1_ColorFinish As QuestionGroup
  Public Q2_ColorFinish_Paint As [Question]
  Public QV2_ColorFinish_PaintAnswer As String
  Public Q5_ColorFinish_FrameOptionsColor As [Question]
  Public QV5_ColorFinish_FrameOptionsColorAnswer As String
  Public Q8_ColorFinish_PaintColor As [Question]
  Public QV8_ColorFinish_PaintColorAnswer As String
  Public Q9_ColorFinish_ExteriorPaintColor As [Question]
  Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
  Public Q10_ColorFinish_ExteriorColor As [Question]
  Public QV10_ColorFinish_ExteriorColorAnswer As String
  Public Q11_ColorFinish_ExteriorFramePaintColors As [Question]
  Public QV11_ColorFinish_ExteriorFramePaintColorsAnswer As String
  Public Q12_ColorFinish_InteriorPaintColor As [Question]
  Public QV12_ColorFinish_InteriorPaintColorAnswer As String
  Public Q13_ColorFinish_InteriorColor As [Question]
  Public QV13_ColorFinish_InteriorColorAnswer As String
  ''' <summary>
  ''' Finds Mastergrain Frame in the Unit Type group, or on the parent when the local group or
  ''' question is absent, and caches its answer name.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions2()
   If oWindow Is Nothing Then Return

   Group3_UnitType = oWindow.QuestionGroups("Unit Type")
   If Not Group3_UnitType Is Nothing Then
    Q4_UnitType_MastergrainFrame = Group3_UnitType.Questions("Mastergrain Frame")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q4_UnitType_MastergrainFrame Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type" , "Mastergrain Frame" , Ignore, Q4_UnitType_MastergrainFrame)
   End If

   If Not Q4_UnitType_MastergrainFrame Is Nothing Then QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
  End Sub
  Public Group3_UnitType As QuestionGroup
  Public Q4_UnitType_MastergrainFrame As [Question]
  Public QV4_UnitType_MastergrainFrameAnswer As String
  ''' <summary>
  ''' Finds Exterior Frame Material in the Frame group, with the same parent fallback, and caches
  ''' its answer name.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions3()
   If oWindow Is Nothing Then Return

   Group6_Frame = oWindow.QuestionGroups("Frame")
   If Not Group6_Frame Is Nothing Then
    Q7_Frame_ExteriorFrameMaterial = Group6_Frame.Questions("Exterior Frame Material")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q7_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame" , "Exterior Frame Material" , Ignore, Q7_Frame_ExteriorFrameMaterial)
   End If

   If Not Q7_Frame_ExteriorFrameMaterial Is Nothing Then QV7_Frame_ExteriorFrameMaterialAnswer = Q7_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
  End Sub
  Public Group6_Frame As QuestionGroup
  Public Q7_Frame_ExteriorFrameMaterial As [Question]
  Public QV7_Frame_ExteriorFrameMaterialAnswer As String
  ''' <summary>
  ''' Each CFNotSet flag starts True, paired with a CF value that starts False. Until code clears
  ''' the flag, the value next to it is still only its default and has not been set.
  ''' </summary>
  Public CFNotSet_isQuestVisibleBaseColorExteriorAluminumBaseColor As Boolean = True
  Public CF_isQuestVisibleBaseColorExteriorAluminumBaseColor As Boolean
  Public CFNotSet_HasOutswingMainWindow As Boolean = True
  Public CF_HasOutswingMainWindow As Boolean
  ''' <summary>
  ''' Resolves the Base Color and Exterior Aluminum Base Color questions, with the same fallback,
  ''' and caches their answer names.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions4()
   If oWindow Is Nothing Then Return

   Group14_BaseColor = oWindow.QuestionGroups("Base Color")
   If Not Group14_BaseColor Is Nothing Then
    Q15_BaseColor_BaseColor = Group14_BaseColor.Questions("Base Color")
    Q16_BaseColor_ExteriorAluminumBaseColor = Group14_BaseColor.Questions("Exterior Aluminum Base Color")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    ' The group and the question share the name "Base Color". The first argument picks the group
    ' and the second picks the question inside it.
    If Q15_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color" , "Base Color" , Ignore, Q15_BaseColor_BaseColor)
    If Q16_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color" , "Exterior Aluminum Base Color" , Ignore, Q16_BaseColor_ExteriorAluminumBaseColor)
   End If

   If Not Q15_BaseColor_BaseColor Is Nothing Then QV15_BaseColor_BaseColorAnswer = Q15_BaseColor_BaseColor.CurrentAnswerBackendName
   If Not Q16_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV16_BaseColor_ExteriorAluminumBaseColorAnswer = Q16_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
  End Sub
  Public Group14_BaseColor As QuestionGroup
  Public Q15_BaseColor_BaseColor As [Question]
  Public QV15_BaseColor_BaseColorAnswer As String
  Public Q16_BaseColor_ExteriorAluminumBaseColor As [Question]
  Public QV16_BaseColor_ExteriorAluminumBaseColorAnswer As String

  ''' <summary>
  ''' Assigns the window first, because every Init method returns at once when it is Nothing. After
  ''' that the constructor copies the window properties and then fills the four question groups in
  ''' sequence. Each Init method writes only its own fields.
  ''' </summary>
  <JitInPKCaching()> _
  Public Sub New(ByVal oWindow As AWindow)
   Me.oWindow = oWindow
   InitOtherFields()
   InitQuestions1()
   InitQuestions2()
   InitQuestions3()
   InitQuestions4()
  End Sub
 End Class

 ''' <summary>
 ''' Caches the series ID and base product type, plus the Base Color and Color / Finish questions
 ''' and their answer names. Unlike WindowInfo_WNAIV30, it keeps no product-type field.
 ''' </summary>
 Private Class WindowInfo_WNAIV897
  Public oWindow As AWindow
  ''' <summary>
  ''' Copies only the series ID and the ToString text of the base product type. ProductType itself
  ''' is not read.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitOtherFields()
   If oWindow Is Nothing Then Return

   Me.iSeriesID = oWindow.SeriesID
   Me.sBasePType = oWindow.BaseProductType.ToString()
  End Sub
  Public iSeriesID As Integer
  Public sBasePType As String

  ''' <summary>
  ''' Resolves the Base Color group's two questions from this window, or from the parent for
  ''' whichever one is missing, and caches their backend answer names.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions1()
   If oWindow Is Nothing Then Return

   Group1_BaseColor = oWindow.QuestionGroups("Base Color")
   If Not Group1_BaseColor Is Nothing Then
    Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
    Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color" , "Base Color" , Ignore, Q2_BaseColor_BaseColor)
    If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color" , "Exterior Aluminum Base Color" , Ignore, Q3_BaseColor_ExteriorAluminumBaseColor)
   End If

   If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
   If Not Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
  End Sub
  Public Group1_BaseColor As QuestionGroup
  Public Q2_BaseColor_BaseColor As [Question]
  Public QV2_BaseColor_BaseColorAnswer As String
  Public Q3_BaseColor_ExteriorAluminumBaseColor As [Question]
  Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
  ''' <summary>
  ''' Resolves Paint, Exterior Color and Paint Color from Color / Finish. The order here differs
  ''' from the other classes, but each question is looked up by name, so the order has no effect on
  ''' the result.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub InitQuestions2()
   If oWindow Is Nothing Then Return

   Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
   If Not Group4_ColorFinish Is Nothing Then
    Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
    Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
    Q7_ColorFinish_PaintColor = Group4_ColorFinish.Questions("Paint Color")
   End If

   If Not oWindow.ParentWindow Is Nothing Then
    Dim Ignore As QuestionGroup = Nothing
    ' The parent is searched only for the questions this window's group lacks. If the whole group
    ' is missing locally, all three are searched for there.
    If Q5_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint" , Ignore, Q5_ColorFinish_Paint)
    If Q6_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Exterior Color" , Ignore, Q6_ColorFinish_ExteriorColor)
    If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish" , "Paint Color" , Ignore, Q7_ColorFinish_PaintColor)
   End If

   If Not Q5_ColorFinish_Paint Is Nothing Then QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
   If Not Q6_ColorFinish_ExteriorColor Is Nothing Then QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
   If Not Q7_ColorFinish_PaintColor Is Nothing Then QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
  End Sub
  Public Group4_ColorFinish As QuestionGroup
  Public Q5_ColorFinish_Paint As [Question]
  Public QV5_ColorFinish_PaintAnswer As String
  Public Q6_ColorFinish_ExteriorColor As [Question]
  Public QV6_ColorFinish_ExteriorColorAnswer As String
  Public Q7_ColorFinish_PaintColor As [Question]
  Public QV7_ColorFinish_PaintColorAnswer As String
  ''' <summary>
  ''' CF_AcI805Cfr starts False and CFNotSet_AcI805Cfr starts True. While the flag is still True,
  ''' the value has not been assigned.
  ''' </summary>
  Public CFNotSet_AcI805Cfr As Boolean = True
  Public CF_AcI805Cfr As Boolean

  ''' <summary>
  ''' The window must be stored first, because both Init methods and InitOtherFields return
  ''' immediately when it is Nothing. With a null window every field keeps its initial value.
  ''' </summary>
  <JitInPKCaching()> _
  Public Sub New(ByVal oWindow As AWindow)
   Me.oWindow = oWindow
   InitOtherFields()
   InitQuestions1()
   InitQuestions2()
  End Sub
 End Class

End Class
