' Snapshots a window, a grille application, a window set and a wrapping into plain fields, so that
' pricing code can read answers and sizes without walking the dataset again. The WindowInfo_PB7
' constructor stores the window and then runs its initializers in a fixed order. Each question
' initializer takes named questions from a named group on the window, asks the parent window for
' any question still Nothing, and then copies each found question's CurrentAnswerBackendName into
' a string field. InitDimensions copies frame width and height the same way, but without a parent
' fallback. The other classes copy series and product-type values, and WrapInfo_PB8 only holds a
' wrapping and its flag pairs.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_Pricing
  Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "NON-DATASET INFO CLASSES"


  Partial Private Class WindowInfo_PB7

#Region "NON-DATASET FIELDS"
    ''' <summary>
    ''' These enum fields start at the enum member whose value is zero, and no code in this file
    ''' assigns them. Until other code sets them, they read as that zero member rather than Nothing.
    ''' </summary>
    Public iShape As WindowTypes = CType(0, WindowTypes)
    Public iPType As ProductTypes = CType(0, ProductTypes)
    Public iBasePType As ProductTypes = CType(0, ProductTypes)
    ''' <summary>
    ''' A fresh GlassList is created for each WindowInfo_PB7 instance, so two windows never share
    ''' one list through this field.
    ''' </summary>
    Public oGlassList As WeltaRia.GlassList = New GlassList
    ''' <summary>
    ''' Every CFNotSet_ flag starts True, which is the not-yet-set state. In WrapInfo_PB8 a flag
    ''' with this prefix sits beside a CF_ field with the same suffix, which is the pattern these
    ''' names follow. No code in this file sets any of these flags to False.
    ''' </summary>
    Public CFNotSet_IsClientIDR1101 As Boolean = True
    Public CFNotSet_IsIGLOOStockSize As Boolean = True
    Public CFNotSet_IsAllPVCSill As Boolean = True
    Public CFNotSet_IsClientIDR1478 As Boolean = True
    Public CFNotSet_IsClientIDR1618 As Boolean = True
    Public CFNotSet_IsClientGroupCASTLE As Boolean = True
    Public CFNotSet_IsClientGroupTIMBR As Boolean = True
    Public CFNotSet_IsClientGroupBMR As Boolean = True
    Public CFNotSet_IsClientGroupILDCO As Boolean = True
    Public CFNotSet_isClientIDR5080 As Boolean = True
    Public CFNotSet_IsClientIDB6045 As Boolean = True
    Public CFNotSet_IsClientGroupLOWES As Boolean = True
    Public CFNotSet_IsClientGroupRONAI As Boolean = True
    Public CFNotSet_IsClientGroupRONA As Boolean = True
    Public CFNotSet_IsClientGroupRDQC As Boolean = True
    Public CFNotSet_IsClientGroupCOUPA As Boolean = True
    Public CFNotSet_IsClientGroupN1285 As Boolean = True
    Public CFNotSet_IsTypicalGrillePattern As Boolean = True
    Public CFNotSet_IsClientIDO4877 As Boolean = True
    Public CFNotSet_IsDirectSetMulledAsSidelite As Boolean = True
    Public CFNotSet_isTopliteJamb55925 As Boolean = True
    Public CFNotSet_isTopliteJamb9261225 As Boolean = True
    Public CFNotSet_isTopliteHeight61199 As Boolean = True
    Public CFNotSet_isTopliteHeight121999 As Boolean = True
    Public CFNotSet_isTopliteHeight202799 As Boolean = True
    Public CFNotSet_isTopliteHeight2836 As Boolean = True
    Public CFNotSet_isTopliteHeight101299 As Boolean = True
    Public CFNotSet_isTopliteHeight131999 As Boolean = True
    Public CFNotSet_isTopliteJamb055 As Boolean = True
    Public CFNotSet_isTopliteJamb63758825 As Boolean = True
    Public CFNotSet_isTopliteJamb9975 As Boolean = True
    Public CFNotSet_isTopliteJamb9825115 As Boolean = True
    Public CFNotSet_isTopliteJamb11625135 As Boolean = True
    Public CFNotSet_isTopliteJamb0975 As Boolean = True
    Public CFNotSet_isTopliteJamb9825135 As Boolean = True
    Public CFNotSet_ConfigurationContainsQuadSlider As Boolean = True
    Public CFNotSet_IsClientGroupVERD As Boolean = True
    Public CFNotSet_IsClientGroupMATERIO As Boolean = True
    Public CFNotSet_IsClientIDR1521 As Boolean = True
    Public CFNotSet_IsClientIDV1045 As Boolean = True
    Public CFNotSet_IsClientIDS9101 As Boolean = True
    Public CFNotSet_IsClientIDB9679 As Boolean = True
    Public CFNotSet_IsClientIDI4400 As Boolean = True
    ''' <summary>
    ''' The -1 start value is the marker for no value. InitDimensions replaces DV5 and DV24 only
    ''' when the matching dimension is found, so a missing Frame Width leaves DV5 at -1. No code in
    ''' this file assigns QV17, so it stays -1 here.
    ''' </summary>
    Public QV17_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
    Public DV5_FrameWidthValue As Single = -1
    Public DV24_FrameHeightValue As Single = -1

#End Region

    ''' <summary>
    ''' Reads the Hardware group. Each question is first taken from the window's own group. Any
    ''' question still Nothing is then requested from the parent window, and only after both passes
    ''' are the answers copied. Because answers are read last, an answer can come from either the
    ''' window or its parent.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions4()
      ' With no window, every question and answer field keeps whatever value it already had. The
      ' constructor therefore has to assign oWindow before it calls this method.
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group19_Hardware = oWindow.QuestionGroups("Hardware")
      ' If the window has no Hardware group, no question is taken from it here, and the parent
      ' lookup below becomes the only source.
      If (Not Group19_Hardware Is Nothing) Then
        Q20_Hardware_KeyedOption = Group19_Hardware.Questions("Keyed Option")
        Q21_Hardware_KeyedAlike = Group19_Hardware.Questions("Keyed Alike")
        Q27_Hardware_ReinforcedMeetingSash = Group19_Hardware.Questions("Reinforced Meeting Sash")
        Q30_Hardware_SashLock = Group19_Hardware.Questions("Sash Lock")
        Q34_Hardware_CutPanelHandle = Group19_Hardware.Questions("Cut Panel Handle")
        Q40_Hardware_LockType = Group19_Hardware.Questions("Lock Type")
        Q42_Hardware_SecurityBar = Group19_Hardware.Questions("Security Bar")
        Q43_Hardware_Footlock = Group19_Hardware.Questions("Footlock")
        Q46_Hardware_LockColor = Group19_Hardware.Questions("Lock Color")
        Q54_Hardware_LumaExteriorHandleColor = Group19_Hardware.Questions("Luma Exterior Handle Color")
        Q55_Hardware_LumaInteriorHandleColor = Group19_Hardware.Questions("Luma Interior Handle Color")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        ' oGroup only receives the group that each FindQuestion call reports, and the next call
        ' overwrites it. Nothing reads it afterward; only the question argument is kept.
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        ' The Is Nothing test keeps a question already found on the window itself, so the window's
        ' own question always wins over the parent's copy.
        If Q20_Hardware_KeyedOption Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", oGroup, Q20_Hardware_KeyedOption)
        End If
        If Q21_Hardware_KeyedAlike Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", oGroup, Q21_Hardware_KeyedAlike)
        End If
        If Q27_Hardware_ReinforcedMeetingSash Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", oGroup, Q27_Hardware_ReinforcedMeetingSash)
        End If
        If Q30_Hardware_SashLock Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", oGroup, Q30_Hardware_SashLock)
        End If
        If Q34_Hardware_CutPanelHandle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", oGroup, Q34_Hardware_CutPanelHandle)
        End If
        If Q40_Hardware_LockType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q40_Hardware_LockType)
        End If
        If Q42_Hardware_SecurityBar Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", oGroup, Q42_Hardware_SecurityBar)
        End If
        If Q43_Hardware_Footlock Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", oGroup, Q43_Hardware_Footlock)
        End If
        If Q46_Hardware_LockColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", oGroup, Q46_Hardware_LockColor)
        End If
        If Q54_Hardware_LumaExteriorHandleColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", oGroup, Q54_Hardware_LumaExteriorHandleColor)
        End If
        If Q55_Hardware_LumaInteriorHandleColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", oGroup, Q55_Hardware_LumaInteriorHandleColor)
        End If
      End If

      ' answers from dataset
      If (Not Q20_Hardware_KeyedOption Is Nothing) Then
        ' An answer field is assigned only when its question was found on the window or its
        ' parent. For example, if Keyed Option is on neither, QV20 keeps its earlier value instead
        ' of being cleared.
        QV20_Hardware_KeyedOptionAnswer = Q20_Hardware_KeyedOption.CurrentAnswerBackendName
      End If

      If (Not Q21_Hardware_KeyedAlike Is Nothing) Then
        QV21_Hardware_KeyedAlikeAnswer = Q21_Hardware_KeyedAlike.CurrentAnswerBackendName
      End If

      If (Not Q27_Hardware_ReinforcedMeetingSash Is Nothing) Then
        QV27_Hardware_ReinforcedMeetingSashAnswer = Q27_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
      End If

      If (Not Q30_Hardware_SashLock Is Nothing) Then
        QV30_Hardware_SashLockAnswer = Q30_Hardware_SashLock.CurrentAnswerBackendName
      End If

      If (Not Q34_Hardware_CutPanelHandle Is Nothing) Then
        QV34_Hardware_CutPanelHandleAnswer = Q34_Hardware_CutPanelHandle.CurrentAnswerBackendName
      End If

      If (Not Q40_Hardware_LockType Is Nothing) Then
        QV40_Hardware_LockTypeAnswer = Q40_Hardware_LockType.CurrentAnswerBackendName
      End If

      If (Not Q42_Hardware_SecurityBar Is Nothing) Then
        QV42_Hardware_SecurityBarAnswer = Q42_Hardware_SecurityBar.CurrentAnswerBackendName
      End If

      If (Not Q43_Hardware_Footlock Is Nothing) Then
        QV43_Hardware_FootlockAnswer = Q43_Hardware_Footlock.CurrentAnswerBackendName
      End If

      If (Not Q46_Hardware_LockColor Is Nothing) Then
        QV46_Hardware_LockColorAnswer = Q46_Hardware_LockColor.CurrentAnswerBackendName
      End If

      If (Not Q54_Hardware_LumaExteriorHandleColor Is Nothing) Then
        QV54_Hardware_LumaExteriorHandleColorAnswer = Q54_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
      End If

      If (Not Q55_Hardware_LumaInteriorHandleColor Is Nothing) Then
        QV55_Hardware_LumaInteriorHandleColorAnswer = Q55_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Same three passes for the Screen group and its two questions: own group first, then the
    ''' parent for any still missing, then the answer copy.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions5()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group22_Screen = oWindow.QuestionGroups("Screen")
      ' A missing Screen group leaves both questions to the parent lookup.
      If (Not Group22_Screen Is Nothing) Then
        Q23_Screen_ScreenOption = Group22_Screen.Questions("Screen Option")
        Q26_Screen_ScreenMesh = Group22_Screen.Questions("Screen Mesh")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        ' Scratch out-argument for FindQuestion, overwritten on each call and never read.
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q23_Screen_ScreenOption Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q23_Screen_ScreenOption)
        End If
        If Q26_Screen_ScreenMesh Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", oGroup, Q26_Screen_ScreenMesh)
        End If
      End If

      ' answers from dataset
      If (Not Q23_Screen_ScreenOption Is Nothing) Then
        ' The answer is copied from whichever window supplied the question. If neither had it, the
        ' field is left untouched.
        QV23_Screen_ScreenOptionAnswer = Q23_Screen_ScreenOption.CurrentAnswerBackendName
      End If

      If (Not Q26_Screen_ScreenMesh Is Nothing) Then
        QV26_Screen_ScreenMeshAnswer = Q26_Screen_ScreenMesh.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Same pattern for the Unit Type group's six questions, including the question whose name
    ''' contains parentheses. Names must match the dataset text exactly, because the lookups are by
    ''' string.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions6()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group31_UnitType = oWindow.QuestionGroups("Unit Type")
      ' Without a Unit Type group on the window, all six questions depend on the parent window.
      If (Not Group31_UnitType Is Nothing) Then
        Q32_UnitType_OperatingPanelExteriorView = Group31_UnitType.Questions("Operating Panel (Exterior View)")
        Q33_UnitType_Assembly = Group31_UnitType.Questions("Assembly")
        Q35_UnitType_ProductBranding = Group31_UnitType.Questions("Product Branding")
        Q53_UnitType_SliderPanelSets = Group31_UnitType.Questions("Slider Panel Sets")
        Q63_UnitType_OperationVenting = Group31_UnitType.Questions("Operation / Venting")
        Q74_UnitType_TemplateRequired = Group31_UnitType.Questions("Template Required")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        ' Receives the group found by each parent lookup. Only the question argument matters
        ' afterward.
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q32_UnitType_OperatingPanelExteriorView Is Nothing Then
          ' The parent lookup uses the same group and question names as the direct lookup above,
          ' so a renamed question must be changed in both places.
          oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q32_UnitType_OperatingPanelExteriorView)
        End If
        If Q33_UnitType_Assembly Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q33_UnitType_Assembly)
        End If
        If Q35_UnitType_ProductBranding Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oGroup, Q35_UnitType_ProductBranding)
        End If
        If Q53_UnitType_SliderPanelSets Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", oGroup, Q53_UnitType_SliderPanelSets)
        End If
        If Q63_UnitType_OperationVenting Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oGroup, Q63_UnitType_OperationVenting)
        End If
        If Q74_UnitType_TemplateRequired Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", oGroup, Q74_UnitType_TemplateRequired)
        End If
      End If

      ' answers from dataset
      If (Not Q32_UnitType_OperatingPanelExteriorView Is Nothing) Then
        ' Each Unit Type answer is copied only if its question was resolved by one of the two
        ' lookups.
        QV32_UnitType_OperatingPanelExteriorViewAnswer = Q32_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
      End If

      If (Not Q33_UnitType_Assembly Is Nothing) Then
        QV33_UnitType_AssemblyAnswer = Q33_UnitType_Assembly.CurrentAnswerBackendName
      End If

      If (Not Q35_UnitType_ProductBranding Is Nothing) Then
        QV35_UnitType_ProductBrandingAnswer = Q35_UnitType_ProductBranding.CurrentAnswerBackendName
      End If

      If (Not Q53_UnitType_SliderPanelSets Is Nothing) Then
        QV53_UnitType_SliderPanelSetsAnswer = Q53_UnitType_SliderPanelSets.CurrentAnswerBackendName
      End If

      If (Not Q63_UnitType_OperationVenting Is Nothing) Then
        QV63_UnitType_OperationVentingAnswer = Q63_UnitType_OperationVenting.CurrentAnswerBackendName
      End If

      If (Not Q74_UnitType_TemplateRequired Is Nothing) Then
        QV74_UnitType_TemplateRequiredAnswer = Q74_UnitType_TemplateRequired.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Resolves the single Door Model question of the Garden group, falling back to the parent
    ''' window when the window lacks it.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions7()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group37_Garden = oWindow.QuestionGroups("Garden")
      If (Not Group37_Garden Is Nothing) Then
        Q38_Garden_DoorModel = Group37_Garden.Questions("Door Model")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q38_Garden_DoorModel Is Nothing Then
          ' Runs only when the window's own Garden group did not supply Door Model.
          oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oGroup, Q38_Garden_DoorModel)
        End If
      End If

      ' answers from dataset
      If (Not Q38_Garden_DoorModel Is Nothing) Then
        ' QV38 is set only when Door Model was found somewhere, and otherwise keeps its earlier
        ' value.
        QV38_Garden_DoorModelAnswer = Q38_Garden_DoorModel.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Resolves the eight Color / Finish questions with the same window-then-parent order. The
    ''' group name includes spaces and a slash and is matched as written.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions8()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group47_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      ' Group lookup by its exact name. Without the group, every question here waits for the
      ' parent pass.
      If (Not Group47_ColorFinish Is Nothing) Then
        Q48_ColorFinish_Paint = Group47_ColorFinish.Questions("Paint")
        Q49_ColorFinish_InteriorColor = Group47_ColorFinish.Questions("Interior Color")
        Q50_ColorFinish_ExteriorColor = Group47_ColorFinish.Questions("Exterior Color")
        Q51_ColorFinish_PaintMortiseHandle = Group47_ColorFinish.Questions("Paint Mortise Handle")
        Q52_ColorFinish_PaintColor = Group47_ColorFinish.Questions("Paint Color")
        Q61_ColorFinish_PaintBellevueMobileSashExterior = Group47_ColorFinish.Questions("Paint Bellevue Mobile Sash Exterior")
        Q70_ColorFinish_ExteriorPaintColor = Group47_ColorFinish.Questions("Exterior Paint Color")
        Q71_ColorFinish_InteriorPaintColor = Group47_ColorFinish.Questions("Interior Paint Color")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        ' Scratch holder for the group returned by each FindQuestion call.
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q48_ColorFinish_Paint Is Nothing Then
          ' Fills only the Color / Finish questions that are still Nothing, so questions already
          ' found on the window are not replaced by the parent's.
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q48_ColorFinish_Paint)
        End If
        If Q49_ColorFinish_InteriorColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oGroup, Q49_ColorFinish_InteriorColor)
        End If
        If Q50_ColorFinish_ExteriorColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q50_ColorFinish_ExteriorColor)
        End If
        If Q51_ColorFinish_PaintMortiseHandle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", oGroup, Q51_ColorFinish_PaintMortiseHandle)
        End If
        If Q52_ColorFinish_PaintColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oGroup, Q52_ColorFinish_PaintColor)
        End If
        If Q61_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", oGroup, Q61_ColorFinish_PaintBellevueMobileSashExterior)
        End If
        If Q70_ColorFinish_ExteriorPaintColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", oGroup, Q70_ColorFinish_ExteriorPaintColor)
        End If
        If Q71_ColorFinish_InteriorPaintColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", oGroup, Q71_ColorFinish_InteriorPaintColor)
        End If
      End If

      ' answers from dataset
      If (Not Q48_ColorFinish_Paint Is Nothing) Then
        ' The answers are copied in the same order as the lookups. A question found on neither
        ' window leaves its answer field unchanged.
        QV48_ColorFinish_PaintAnswer = Q48_ColorFinish_Paint.CurrentAnswerBackendName
      End If

      If (Not Q49_ColorFinish_InteriorColor Is Nothing) Then
        QV49_ColorFinish_InteriorColorAnswer = Q49_ColorFinish_InteriorColor.CurrentAnswerBackendName
      End If

      If (Not Q50_ColorFinish_ExteriorColor Is Nothing) Then
        QV50_ColorFinish_ExteriorColorAnswer = Q50_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      End If

      If (Not Q51_ColorFinish_PaintMortiseHandle Is Nothing) Then
        QV51_ColorFinish_PaintMortiseHandleAnswer = Q51_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
      End If

      If (Not Q52_ColorFinish_PaintColor Is Nothing) Then
        QV52_ColorFinish_PaintColorAnswer = Q52_ColorFinish_PaintColor.CurrentAnswerBackendName
      End If

      If (Not Q61_ColorFinish_PaintBellevueMobileSashExterior Is Nothing) Then
        QV61_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q61_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName
      End If

      If (Not Q70_ColorFinish_ExteriorPaintColor Is Nothing) Then
        QV70_ColorFinish_ExteriorPaintColorAnswer = Q70_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
      End If

      If (Not Q71_ColorFinish_InteriorPaintColor Is Nothing) Then
        QV71_ColorFinish_InteriorPaintColorAnswer = Q71_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Resolves four Door Panel questions, first from the window and then from the parent window
    ''' for any still missing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions9()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group64_DoorPanel = oWindow.QuestionGroups("Door Panel")
      ' A missing Door Panel group on the window sends all four lookups to the parent.
      If (Not Group64_DoorPanel Is Nothing) Then
        Q65_DoorPanel_StandardGlazingType = Group64_DoorPanel.Questions("Standard Glazing Type")
        Q66_DoorPanel_StandardGlazingMethod = Group64_DoorPanel.Questions("Standard Glazing Method")
        Q67_DoorPanel_EnergeticGlass = Group64_DoorPanel.Questions("Energetic Glass")
        Q69_DoorPanel_DoorGlassFamily = Group64_DoorPanel.Questions("Door Glass Family")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        ' Out-argument for the group found by FindQuestion; it is overwritten on each call.
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q65_DoorPanel_StandardGlazingType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oGroup, Q65_DoorPanel_StandardGlazingType)
        End If
        If Q66_DoorPanel_StandardGlazingMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oGroup, Q66_DoorPanel_StandardGlazingMethod)
        End If
        If Q67_DoorPanel_EnergeticGlass Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", oGroup, Q67_DoorPanel_EnergeticGlass)
        End If
        If Q69_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oGroup, Q69_DoorPanel_DoorGlassFamily)
        End If
      End If

      ' answers from dataset
      If (Not Q65_DoorPanel_StandardGlazingType Is Nothing) Then
        ' Each Door Panel answer reflects the question from whichever window supplied it.
        QV65_DoorPanel_StandardGlazingTypeAnswer = Q65_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
      End If

      If (Not Q66_DoorPanel_StandardGlazingMethod Is Nothing) Then
        QV66_DoorPanel_StandardGlazingMethodAnswer = Q66_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
      End If

      If (Not Q67_DoorPanel_EnergeticGlass Is Nothing) Then
        QV67_DoorPanel_EnergeticGlassAnswer = Q67_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
      End If

      If (Not Q69_DoorPanel_DoorGlassFamily Is Nothing) Then
        QV69_DoorPanel_DoorGlassFamilyAnswer = Q69_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Resolves the Part Reason question of the Parts group, with the same parent fallback.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions10()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Group72_Parts = oWindow.QuestionGroups("Parts")
      If (Not Group72_Parts Is Nothing) Then
        Q73_Parts_PartReason = Group72_Parts.Questions("Part Reason")
      End If

      ' questions not found on this window are looked up on the parent window
      If (Not oWindow.ParentWindow Is Nothing) Then
        Dim oGroup As WeltaRia.QuestionGroup = Nothing
        If Q73_Parts_PartReason Is Nothing Then
          ' Only reached when the window itself has no Part Reason question in its Parts group.
          oWindow.ParentWindow.FindQuestion("Parts", "Part Reason", oGroup, Q73_Parts_PartReason)
        End If
      End If

      ' answers from dataset
      If (Not Q73_Parts_PartReason Is Nothing) Then
        ' QV73 is assigned only when Part Reason was found on the window or its parent.
        QV73_Parts_PartReasonAnswer = Q73_Parts_PartReason.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Copies the Frame Width and Frame Height values. Unlike the questions, there is no
    ''' parent-window fallback. For example, if Frame Width is found with Value 36 and Frame Height
    ''' is absent, DV5 becomes 36 and DV24 stays -1.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitDimensions()
      If oWindow Is Nothing Then
        Exit Sub
      End If

      ' dimensions from dataset
      oWindow.FindDimension("Frame Width", D5_FrameWidthFree)
      ' FindDimension fills D5 through its argument. The Nothing test keeps DV5 at its -1 marker
      ' when no such dimension exists.
      If (Not D5_FrameWidthFree Is Nothing) Then
        DV5_FrameWidthValue = D5_FrameWidthFree.Value
      End If

      oWindow.FindDimension("Frame Height", D24_FrameHeightFree)
      ' Same guard for the height: a missing Frame Height leaves DV24 at -1.
      If (Not D24_FrameHeightFree Is Nothing) Then
        DV24_FrameHeightValue = D24_FrameHeightFree.Value
      End If

    End Sub

    ''' <summary>
    ''' Stores the window first, because every initializer exits at once when oWindow is Nothing. It
    ''' then runs the initializers in a fixed order, ending with the dimensions. Passing Nothing
    ''' gives an object holding only its start values.
    ''' </summary>
    <JitInPKCaching()> _
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      Me.InitOtherFields()
      Me.InitQuestions1()
      Me.InitQuestions2()
      Me.InitQuestions3()
      Me.InitQuestions4()
      Me.InitQuestions5()
      Me.InitQuestions6()
      Me.InitQuestions7()
      Me.InitQuestions8()
      Me.InitQuestions9()
      Me.InitQuestions10()
      Me.InitDimensions()
    End Sub

  End Class

  ''' <summary>
  ''' Snapshot of one grille application. It takes six questions straight from the grille
  ''' application's own question list, with no group and no parent fallback.
  ''' </summary>
  Private Class GrilleAppInfo_PB7

#Region "NON-DATASET FIELDS"
    ''' <summary>
    ''' The grille application being read. The constructor sets it before any initializer runs.
    ''' </summary>
    Public ga As WeltaRia.AGrilleApp
    ''' <summary>
    ''' Copied from ga.GAI in InitOtherFields. It stays 0 when ga is Nothing.
    ''' </summary>
    Public iGAI As Integer

    ' PB SO(15) question fields
    Public Q56_ga_PaintGrilles As WeltaRia.Question
    ''' <summary>
    ''' Each QV field holds the backend answer name of the question field above it, and stays
    ''' Nothing when that question was not found.
    ''' </summary>
    Public QV56_ga_PaintGrillesAnswer As String
    Public Q57_ga_Paintedgrillconfiguration As WeltaRia.Question
    Public QV57_ga_PaintedgrillconfigurationAnswer As String
    Public Q58_ga_ExteriorPaintColor As WeltaRia.Question
    Public QV58_ga_ExteriorPaintColorAnswer As String
    Public Q59_ga_InteriorPaintColor As WeltaRia.Question
    Public QV59_ga_InteriorPaintColorAnswer As String
    Public Q60_ga_PaintedColor As WeltaRia.Question
    Public QV60_ga_PaintedColorAnswer As String
    Public Q62_ga_SpacerBarIncluded As WeltaRia.Question
    Public QV62_ga_SpacerBarIncludedAnswer As String

#End Region

    ''' <summary>
    ''' Copies the non-question value GAI. It exits early when there is no grille application.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitOtherFields()
      ' fields that do not come from dataset
      ' e.g. objects, lists, flags
      If ga Is Nothing Then
        Exit Sub
      End If
      ' non-ds fields
      iGAI = ga.GAI

    End Sub

    ''' <summary>
    ''' Questions are read directly from ga.Questions by name. There is no parent fallback, so a
    ''' question absent here leaves both its question and answer fields as Nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitQuestions1()
      If ga Is Nothing Then
        Exit Sub
      End If

      ' group/questions from dataset
      Q56_ga_PaintGrilles = ga.Questions("Paint Grilles")
      Q57_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
      Q58_ga_ExteriorPaintColor = ga.Questions("Exterior Paint Color")
      Q59_ga_InteriorPaintColor = ga.Questions("Interior Paint Color")
      Q60_ga_PaintedColor = ga.Questions("Painted Color")
      Q62_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
      ' answers from dataset
      If (Not Q56_ga_PaintGrilles Is Nothing) Then
        ' The answer is read only after its question reference is confirmed not Nothing.
        QV56_ga_PaintGrillesAnswer = Q56_ga_PaintGrilles.CurrentAnswerBackendName
      End If

      If (Not Q57_ga_Paintedgrillconfiguration Is Nothing) Then
        QV57_ga_PaintedgrillconfigurationAnswer = Q57_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
      End If

      If (Not Q58_ga_ExteriorPaintColor Is Nothing) Then
        QV58_ga_ExteriorPaintColorAnswer = Q58_ga_ExteriorPaintColor.CurrentAnswerBackendName
      End If

      If (Not Q59_ga_InteriorPaintColor Is Nothing) Then
        QV59_ga_InteriorPaintColorAnswer = Q59_ga_InteriorPaintColor.CurrentAnswerBackendName
      End If

      If (Not Q60_ga_PaintedColor Is Nothing) Then
        QV60_ga_PaintedColorAnswer = Q60_ga_PaintedColor.CurrentAnswerBackendName
      End If

      If (Not Q62_ga_SpacerBarIncluded Is Nothing) Then
        QV62_ga_SpacerBarIncludedAnswer = Q62_ga_SpacerBarIncluded.CurrentAnswerBackendName
      End If

    End Sub

    ''' <summary>
    ''' Sets ga before the initializers run, because both exit when ga is Nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
      Me.ga = ga
      Me.InitOtherFields()
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Snapshot of a window set's series ID and product type as plain fields.
  ''' </summary>
  Private Class WindowSetInfo_PB7

#Region "NON-DATASET FIELDS"
    Public windowSet As WeltaRia.AWindowset
    ' non-QBO fields
    Public iWSSeries As Integer
    ''' <summary>
    ''' Starts at the enum member for zero and keeps it when windowSet is Nothing.
    ''' </summary>
    Public iWSPType As ProductTypes = CType(0, ProductTypes)

#End Region

    ''' <summary>
    ''' Copies SeriesID and ProductType. It does nothing when the window set is Nothing, so the
    ''' fields keep their defaults.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitOtherFields()
      If windowSet Is Nothing Then
        Exit Sub
      End If
      ' fields that do not come from dataset
      ' e.g. objects, lists, flags
      ' non-ds fields
      iWSSeries = windowSet.SeriesID
      ' The CType converts the product-type value into the ProductTypes enum. It does not check
      ' that the value is a defined member.
      iWSPType = CType(windowSet.ProductType, ProductTypes)
    End Sub

    <JitInPKCaching()> _
    Public Sub New(ByVal windowSet As WeltaRia.AWindowset)
      Me.windowSet = windowSet
      Me.InitOtherFields()
    End Sub
  End Class

  ''' <summary>
  ''' Holds a window with its series ID and its product type as text.
  ''' </summary>
  Private Class WindowInfo_ChoosePB8

    ' QBO object is only object

    Public oWindow As WeltaRia.AWindow
    ' non-QBO fields
    Public iSeriesID As Integer
    ''' <summary>
    ''' Set from the ProductTypes enum name. For a value with no defined member, Enum.ToString
    ''' returns the number as digits.
    ''' </summary>
    Public sPType As String


    ''' <summary>
    ''' Copies SeriesID and the product-type name. It leaves both at their defaults, 0 and Nothing,
    ''' when there is no window.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Exit Sub
      End If
      ' fields that do not come from QBO
      ' e.g. objects, lists, flags
      ' non-QBO fields
      iSeriesID = oWindow.SeriesID
      ' Converting to ProductTypes before ToString yields the member name, not the raw number, so
      ' comparisons against this string use enum names.
      sPType = CType(oWindow.ProductType, ProductTypes).ToString
    End Sub

    ''' <summary>
    ''' Stores the window and then derives the other fields from it.
    ''' </summary>
    <JitInPKCaching()> _
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      Me.InitOtherFields()
    End Sub
  End Class

  ''' <summary>
  ''' Holds a window set with its series ID and its base product type as text.
  ''' </summary>
  Private Class WindowSetInfo_ChoosePB8

    ' QBO object is only object

    Public windowSet As WeltaRia.AWindowset
    ' non-QBO fields
    Public iWSSeries As Integer
    ''' <summary>
    ''' Set from the BaseProductType value, not ProductType, unlike WindowSetInfo_PB7.
    ''' </summary>
    Public sWSBasePType As String

    ''' <summary>
    ''' Copies SeriesID and the base product-type name. It does nothing when windowSet is Nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub InitOtherFields()
      If windowSet Is Nothing Then
        Exit Sub
      End If
      ' fields that do not come from QBO
      ' e.g. objects, lists, flags
      ' non-QBO fields
      iWSSeries = windowSet.SeriesID
      ' Enum.ToString gives the member name, or digits for a value that has no defined member.
      sWSBasePType = CType(windowSet.BaseProductType, ProductTypes).ToString
    End Sub

    ''' <summary>
    ''' Stores the window set before InitOtherFields reads from it.
    ''' </summary>
    <JitInPKCaching()> _
    Public Sub New(ByVal windowSet As WeltaRia.AWindowset)
      Me.windowSet = windowSet
      Me.InitOtherFields()
    End Sub
  End Class


#End Region

#Region "NON-DATASET OBJECTS"
  ''' <summary>
  ''' Holds a wrapping with two pairs of fields. Each CFNotSet_ flag starts True, and its CF_
  ''' partner starts False.
  ''' </summary>
  Private Class WrapInfo_PB8
    Public oWrap As WeltaRia.MIREVELWrapping
    ''' <summary>
    ''' The CFNotSet_ flag and the CF_ value share a suffix. Only the flag is given a start value
    ''' here, so CF_IsFrameExtended stays False until other code assigns it.
    ''' </summary>
    Public CFNotSet_IsFrameExtended As Boolean = True
    Public CF_IsFrameExtended As Boolean
    ''' <summary>
    ''' Same pairing for the SillWithHorn2015 value: the flag starts True and the CF_ field starts
    ''' False.
    ''' </summary>
    Public CFNotSet_IsSillWithHorn2015 As Boolean = True
    Public CF_IsSillWithHorn2015 As Boolean
    ''' <summary>
    ''' Only stores the wrapping; nothing is derived here. Both flag pairs keep their start values
    ''' until other code sets them.
    ''' </summary>
    <JitInPKCaching()> _
    Public Sub New(ByVal oWrap As WeltaRia.MIREVELWrapping)
      Me.oWrap = oWrap
    End Sub
  End Class

#End Region

End Class
