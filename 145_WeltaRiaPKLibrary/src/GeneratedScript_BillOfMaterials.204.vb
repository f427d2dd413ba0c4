' Computes one bill-of-materials instruction value for a window by running an ordered chain of
' quote-answer rules against it. The main function builds a single BOMRule from the window, its
' parent wrapping and its grille app. It then re-arms that rule with SetMainProperties before each
' rule. Each rule compares answers read through CSRuleVariableValue and, on a match, writes a
' literal code, looks a code up through DataAccess.LookupAttribute, copies a value from another
' assembly's instruction, or appends a suffix. Two rule groups are passed to helper functions,
' which take the running result and return it unchanged when their own test fails. Most rules
' overwrite the result, so the last matching rule wins, and each match is written to the history
' log as it happens.
Imports ZALDETIA.DataLayer
Imports WeltaRia
Imports PK3
Imports PK1
Imports PK40
Imports ZALDETIA.Constants.STRG.BOM
Imports ZALDETIA.Constants.STRG.Macro_Attributes
Imports PKData

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Window Instruction Value"
    ''' <summary>
    ''' Evaluates the rules strictly from top to bottom, starting from an empty result. If no rule
    ''' matches, the empty string is returned, so callers must be able to handle an empty value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case32(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Both reads dereference the window, so a Nothing SourceWindow fails here before any rule
        ' is evaluated.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' create the rule and add the window - this will be the value considered.
        Dim oRule As New BOMRule

        ' This one rule object is reused by every rule below, including inside the helpers. Each
        ' rule must therefore call SetMainProperties first to replace the identity left by the
        ' previous rule.
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim szTemp As String = String.Empty

        Dim attributeName As String = ""



        ' Win supplies the raw quote answers and the product type iPType that every condition
        ' below reads.
        Dim Win As New WindowInfo_WNAIV32(oWindow)

        ' Attribute is consumed only by GetOtherAssemblyInstructionValue, here and in the R75889
        ' helper, to read an instruction value from another assembly.
        Dim Attribute As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)



        ' Fires for a White #141 color that is unpainted or painted only on the exterior, for a
        ' White #141 interior slab, or for a steel slab whose interior slab is left unpainted. It
        ' sets the base code W141, which later rules may replace or extend.
        oRule.SetMainProperties(7376, 0, 32, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.QuoteValue, Win.QV2_ColorFinish_ColorAnswer, RuleSections.eSection_General, "Color / Finish", "Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) = "No")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.QuoteValue, Win.QV2_ColorFinish_ColorAnswer, RuleSections.eSection_General, "Color / Finish", "Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) = "Exterior")) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.QuoteValue, Win.QV4_ColorFinish_InteriorSlabColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Slab Color")) = "White #141") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuoteValue, Win.QV6_UnitType_SlabMaterialAnswer, RuleSections.eSection_General, "Unit Type", "Slab Material")) = "Steel") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.QuoteValue, Win.QV4_ColorFinish_InteriorSlabColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Slab Color")) = "No Paint")) Then
            szTemp = "W141"
            rc = szTemp
            ' The logged value is rc after assignment, and the trailing argument repeats the
            ' literal that was applied.
            AddHistoryLogEntryStandardValueRule(7376, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "W141")
        End If

        ' Primed units that are unpainted or painted only on the exterior get PR. If such a unit
        ' also matched 7376 through its slab clauses, PR overwrites the W141 set there.
        oRule.SetMainProperties(43345, 0, 32, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.QuoteValue, Win.QV2_ColorFinish_ColorAnswer, RuleSections.eSection_General, "Color / Finish", "Color")) = "Primed") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) = "No")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.QuoteValue, Win.QV2_ColorFinish_ColorAnswer, RuleSections.eSection_General, "Color / Finish", "Color")) = "Primed") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) = "Exterior")) Then
            szTemp = "PR"
            rc = szTemp
            AddHistoryLogEntryStandardValueRule(43345, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "PR")
        End If

        oRule.SetMainProperties(10972, 0, 32, 0, 0, 0)
        ' A paint answer of the same exterior and interior color replaces the result with a lookup
        ' of the chosen paint color.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            ' The second number given to SetLookupProperties (88) is the same table key passed as
            ' a string to LookupAttribute two lines down. Keep the two in step when editing any
            ' lookup rule.
            oRule.SetLookupProperties(68, 88, "Paint Color")
            ' The answer text itself becomes the lookup key, and whatever LookupAttribute returns
            ' for it in table 88 overwrites rc, discarding W141 or PR from the rules above.
            attributeName = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuoteValue, Win.QV7_ColorFinish_PaintColorAnswer, RuleSections.eSection_Assembly, "Color / Finish", "Paint Color"))
            szTemp = Me.DataAccess.LookupAttribute(attributeName, String.Empty, String.Empty, "88")
            rc = szTemp
            AddHistoryLogEntryLookupTableRule(10972, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Paint Color")
        End If

        oRule.SetMainProperties(10976, 0, 32, 0, 0, 0)
        ' Any paint answer other than No or Exterior counts as interior painting here. When every
        ' interior part shares one color, the interior color answer is looked up in table 89
        ' instead.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "No") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuoteValue, Win.QV8_ColorFinish_InteriorPaintColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color") Then
            oRule.SetLookupProperties(69, 89, "Paint Interior Color")
            attributeName = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuoteValue, Win.QV9_ColorFinish_InteriorColorAnswer, RuleSections.eSection_Assembly, "Color / Finish", "Interior Color"))
            szTemp = Me.DataAccess.LookupAttribute(attributeName, String.Empty, String.Empty, "89")
            rc = szTemp
            AddHistoryLogEntryLookupTableRule(10976, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Paint Interior Color")
        End If

        ' For any product type other than the direct-set window set, the helper always runs. For
        ' the direct-set window set it runs only on assembly 52, and only when the sidelite option
        ' is neither PVC Direct Set nor Full Lite.
        oRule.SetMainProperties(75887, 0, 0, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If (Win.iPType <> WeltaRia.ProductTypes.ptJAIV_DS_Window_Set) OrElse (AssemblyID = 52 AndAlso Win.iPType = WeltaRia.ProductTypes.ptJAIV_DS_Window_Set AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) <> "Full Lite") Then
            ' The helper receives the current rc and returns it untouched unless its own paint
            ' test passes.
            rc = GetWindowInstructionValue_Case32_R75887(AssemblyID, InstructionID, rc, oRule, Win, Attribute)
        End If

        ' This is the exact complement of the direct-set branch above: assembly 52 of a direct-set
        ' window set with PVC Direct Set or Full Lite. So on assembly 52 direct-set units exactly
        ' one of 75887 and 75889 runs, and on other direct-set assemblies neither does.
        oRule.SetMainProperties(75889, 0, 0, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If (AssemblyID = 52 AndAlso Win.iPType = WeltaRia.ProductTypes.ptJAIV_DS_Window_Set AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") OrElse (AssemblyID = 52 AndAlso Win.iPType = WeltaRia.ProductTypes.ptJAIV_DS_Window_Set AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite") Then
            rc = GetWindowInstructionValue_Case32_R75889(AssemblyID, InstructionID, rc, oRule, Win, Attribute)
        End If

        ' Unlike 75889, this test does not check AssemblyID. Any assembly of a Full Lite
        ' direct-set unit without a wood interior therefore copies the Unit assembly's Interior
        ' Frame Color. On assembly 52 this repeats the value that 58744 has already set.
        oRule.SetMainProperties(75888, 0, 32, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If (Win.iPType = WeltaRia.ProductTypes.ptJAIV_DS_Window_Set AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuoteValue, Win.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.eSection_General, "Frame", "Interior Frame Material")) <> "Wood Inside") Then
            ' The value comes from the Unit assembly's Interior Frame Color instruction, resolved
            ' through Attribute, and it replaces rc outright.
            szTemp = GetOtherAssemblyInstructionValue(Attribute, "Unit", "Interior Frame Color")
            rc = szTemp
            AddHistoryLogEntryVirtualFunctionRule(75888, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Get Other Assembly Instruction Value", "Unit", "Interior Frame Color")
        End If

        ' This is the complement of 75888 on the frame material. Full Lite direct-set units with a
        ' wood interior get the literal W141 instead of the copied color.
        oRule.SetMainProperties(60379, 0, 32, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If (Win.iPType = WeltaRia.ProductTypes.ptJAIV_DS_Window_Set AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuoteValue, Win.QV10_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.eSection_General, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuoteValue, Win.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.eSection_General, "Frame", "Interior Frame Material")) = "Wood Inside") Then
            szTemp = "W141"
            rc = szTemp
            AddHistoryLogEntryStandardValueRule(60379, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "W141")
        End If

        ' This is the only accumulating rule: it appends P to whatever rc holds. For example,
        ' Color White #141, Paint No and Interior Slab Color White #137 on a steel slab without
        ' factory staining give W141 from 7376 and then W141P here. If rc is still empty, the
        ' result is just P.
        oRule.SetMainProperties(59004, 0, 32, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuoteValue, Win.QV7_ColorFinish_PaintColorAnswer, RuleSections.eSection_General, "Color / Finish", "Paint Color")) = "White #137") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.QuoteValue, Win.QV4_ColorFinish_InteriorSlabColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Slab Color")) = "White #137") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuoteValue, Win.QV9_ColorFinish_InteriorColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Color")) = "White #137") Then
            szTemp = "P"
            rc &= szTemp
            ' Logged with eAccumulate, and the value passed is the combined string, not the suffix
            ' alone.
            AddHistoryLogEntryStandardValueRule(59004, rc, AssemblyID, InstructionID, , , BomHistoryActions.eAccumulate, BomHistoryTargets.eMacroAttribute, "P")
        End If

        ' AndAlso binds tighter than OrElse, so the test reads as two alternatives. The first is a
        ' fiberglass slab whose interior fiberglass painting is No Paint. The second is a
        ' fiberglass slab with none of the three interior stain answers and none of the three
        ' interior paint answers.
        oRule.SetMainProperties(61762, 0, 32, 0, 0, 0)
        '    Type: PTRC_Default_Lookups
        '    QuoteValue (Q)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuoteValue, Win.QV6_UnitType_SlabMaterialAnswer, RuleSections.eSection_General, "Unit Type", "Slab Material")) = "Fiberglass") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.QuoteValue, Win.QV13_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Fiberglass Slab Painting")) = "No Paint") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuoteValue, Win.QV6_UnitType_SlabMaterialAnswer, RuleSections.eSection_General, "Unit Type", "Slab Material")) = "Fiberglass") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) <> "Stain Interior Only") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) <> "Yes (Interior and Exterior)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) <> "Yes (Interior and Exterior different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, Win.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")) Then
            szTemp = "NONE"
            ' NONE replaces the whole result, including any P suffix appended just above.
            rc = szTemp
            AddHistoryLogEntryStandardValueRule(61762, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "NONE")
        End If

        oRule.SetMainProperties(61701, 0, 32, 0, 0, 0)
        ' The same precedence applies here: factory staining combined with either an interior-only
        ' stain or different interior and exterior stains.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuoteValue, Win.QV15_ColorFinish_StainingmodeAnswer, RuleSections.eSection_General, "Color / Finish", "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) = "Stain Interior Only") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV15_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuoteValue, Win.QV15_ColorFinish_StainingmodeAnswer, RuleSections.eSection_General, "Color / Finish", "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) = "Yes (Interior and Exterior different)")) Then
            oRule.SetLookupProperties(395, 460, "Stain Door Interior Color")
            ' The interior stain color answer is looked up in table 460, which matches the second
            ' SetLookupProperties number.
            attributeName = CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorStainColorAnswer", RuleVariableTypes.QuoteValue, Win.QV16_ColorFinish_InteriorStainColorAnswer, RuleSections.eSection_Assembly, "Color / Finish", "Interior Stain Color"))
            szTemp = Me.DataAccess.LookupAttribute(attributeName, String.Empty, String.Empty, "460")
            rc = szTemp
            AddHistoryLogEntryLookupTableRule(61701, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Stain Door Interior Color")
        End If

        oRule.SetMainProperties(61703, 0, 32, 0, 0, 0)
        ' Factory staining with the same stain inside and out uses the factory stain color
        ' instead. Its stain answer differs from both answers 61701 accepts, so the two stain
        ' lookups never both fire.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuoteValue, Win.QV15_ColorFinish_StainingmodeAnswer, RuleSections.eSection_General, "Color / Finish", "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_StainAnswer", RuleVariableTypes.QuoteValue, Win.QV14_ColorFinish_StainAnswer, RuleSections.eSection_General, "Color / Finish", "Stain")) = "Yes (Interior and Exterior)") Then
            oRule.SetLookupProperties(396, 461, "Stain Factory Colors")
            attributeName = CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_FactoryStainColorAnswer", RuleVariableTypes.QuoteValue, Win.QV17_ColorFinish_FactoryStainColorAnswer, RuleSections.eSection_Assembly, "Color / Finish", "Factory Stain Color"))
            szTemp = Me.DataAccess.LookupAttribute(attributeName, String.Empty, String.Empty, "461")
            ' Being last, the stain lookups override everything set before them, including NONE
            ' and the P suffix.
            rc = szTemp
            AddHistoryLogEntryLookupTableRule(61703, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Stain Factory Colors")
        End If

        ' The result is empty when no rule matched; otherwise it is the value set by the last
        ' matching rule, possibly with P appended.
        Return rc

    End Function
#End Region
#Region "Virtual Functions"

    ''' <summary>
    ''' Handles interior slab painting when interior parts are painted different colors. With a
    ''' paint answer other than No or Exterior and a slab color other than No Paint, the slab color
    ''' answer is looked up in table 86; otherwise rc passes through unchanged. It re-arms the
    ''' shared oRule, so the caller's next rule must call SetMainProperties again.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case32_R75887(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV32, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim szTemp As String = String.Empty
        Dim attributeName As String = ""


        oRule.SetMainProperties(10979, 0, 32, 0, 0, 0)
        ' The slab color is tested here against No Paint and then read again below as the lookup
        ' key, so both reads must name the same quote answer.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "No") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_ColorFinish_PaintAnswer, RuleSections.eSection_General, "Color / Finish", "Paint")) <> "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV8_ColorFinish_InteriorPaintColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV4_ColorFinish_InteriorSlabColorAnswer, RuleSections.eSection_General, "Color / Finish", "Interior Slab Color")) <> "No Paint") Then
            ' Table 86 in SetLookupProperties must match the string key passed to LookupAttribute
            ' below.
            oRule.SetLookupProperties(66, 86, "Paint Interior Slab Color")
            attributeName = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV4_ColorFinish_InteriorSlabColorAnswer, RuleSections.eSection_Assembly, "Color / Finish", "Interior Slab Color"))
            szTemp = Me.DataAccess.LookupAttribute(attributeName, String.Empty, String.Empty, "86")
            ' A successful match discards whatever rc the caller passed in, even the W141 or PR
            ' codes set earlier.
            rc = szTemp
            AddHistoryLogEntryLookupTableRule(10979, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Paint Interior Slab Color")
        End If

        ' The caller assigns this return value back to its own rc, so returning the parameter
        ' unchanged is what leaves earlier results intact.
        Return rc

    End Function

    ''' <summary>
    ''' Copies the Unit assembly's Interior Frame Color for assembly 52 direct-set units with PVC
    ''' Direct Set or Full Lite sidelites, unless the interior frame is wood. With a wood interior,
    ''' rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case32_R75889(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV32, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim szTemp As String = String.Empty


        oRule.SetMainProperties(58744, 0, 32, 0, 0, 0)
        ' A wood interior skips the copy here. For Full Lite units, rule 60379 in the caller then
        ' supplies W141.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuoteValue, winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.eSection_General, "Frame", "Interior Frame Material")) <> "Wood Inside") Then
            ' This reads the same source as rule 75888 in the caller, so both paths produce the
            ' same value for Full Lite units without a wood interior.
            szTemp = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Interior Frame Color")
            rc = szTemp
            ' The history entry records the routine description and both lookup arguments,
            ' mirroring the call above.
            AddHistoryLogEntryVirtualFunctionRule(58744, rc, AssemblyID, InstructionID, , , BomHistoryActions.eValue, BomHistoryTargets.eMacroAttribute, "Get Other Assembly Instruction Value", "Unit", "Interior Frame Color")
        End If
        Return rc

    End Function
#End Region

End Class
