' Picks which of two follow-on rule routines, R65056 or R65058, may rewrite the instruction value
' rc for one window assembly, based on the door or sidelite answers held in winProps. The product
' type decides which questions count: a non-SGU unit is judged by its door panel glass size and
' slab style, and an SGU unit by its sidelite glass size and sidelite style. Each block first
' loads that rule's main properties into oRule, then tests the answers read through
' CSRuleVariableValue. Only a passing test hands rc to the matching routine, and the value that
' comes back, changed or not, is the function's result.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataServicesInterface
Imports WeltaRia.PKInterface
Imports WeltaRia.PKAttributes


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "wna Instructions"

    ''' <summary>
    ''' rc comes in from the caller, may be replaced by a branch routine, and goes back out.
    ''' AssemblyID, InstructionID and oAttributes are only passed along to the branch routines.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case616_R81250(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV616, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Load Defaults
        oRule.SetMainProperties(65056, 0, 0, 0, 0, 0)
        ' Rule 65056 fires when the unit is not the matching configuration: the glass size
        ' differs, or a Steel or Fiberglass slab has a style other than the expected text for that
        ' material. Every clause starts with the iPType test under AndAlso, so only the door
        ' questions are read for non-SGU units and only the sidelite questions for SGU units.
        ' OrElse stops at the first clause that holds. For example, an SGU unit with a Fiberglass
        ' slab, glass "8 x 16" and fiberglass sidelite style "Cottage" makes the last clause true,
        ' so R65056 runs.
        If (winProps.iPType <> ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Glass Size")) <> "21 5/16 x 15 15/16") _
        OrElse (winProps.iPType <> ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Steel" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Steel Slab Style")) <> "Crafstman Slab") _
        OrElse (winProps.iPType <> ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_FiberglassSlabStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV6_DoorPanel_FiberglassSlabStyleAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Fiberglass Slab Style")) <> "Craftsman") _
        OrElse (winProps.iPType = ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Sidelite Glass Size")) <> "8 x 16") _
        OrElse (winProps.iPType = ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Steel" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV9_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Steel Sidelite Style")) <> "Craftsman Sidelite") _
        OrElse (winProps.iPType = ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_SidelitePanel_FiberglassSideliteStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV10_SidelitePanel_FiberglassSideliteStyleAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Fiberglass Sidelite Style")) <> "Craftsman Sidelite") Then
            ' The routine receives the current rc and an oRule still holding rule 65056's
            ' properties. Its return value replaces rc.
            rc = GetWindowInstructionValue_Case616_R65056(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Load Defaults
        oRule.SetMainProperties(65058, 0, 0, 0, 0, 0)
        ' oRule has just been reloaded for rule 65058, so these checks and the call below see that
        ' rule's properties rather than 65056's. This is the matching case: a Steel or Fiberglass
        ' slab with the expected glass size and the expected style for that material. Given the
        ' same answers, this and the 65056 test cannot both hold. Neither holds when the glass
        ' size matches but the material is neither Steel nor Fiberglass. Example: a non-SGU Steel
        ' unit with glass "21 5/16 x 15 15/16" and style "Crafstman Slab" passes here and skipped
        ' 65056.
        If (winProps.iPType <> ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Steel" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Glass Size")) = "21 5/16 x 15 15/16" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Steel Slab Style")) = "Crafstman Slab") _
        OrElse (winProps.iPType <> ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Glass Size")) = "21 5/16 x 15 15/16" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_FiberglassSlabStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV6_DoorPanel_FiberglassSlabStyleAnswer, RuleSections.CSRS_Product _
            , "Door Panel", "Fiberglass Slab Style")) = "Craftsman") _
        OrElse (winProps.iPType = ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Steel" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Sidelite Glass Size")) = "8 x 16" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV9_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Steel Sidelite Style")) = "Craftsman Sidelite") _
        OrElse (winProps.iPType = ProductTypes.CSPT_SGU AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.CSRS_Product _
            , "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Sidelite Glass Size")) = "8 x 16" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_SidelitePanel_FiberglassSideliteStyleAnswer", RuleVariableTypes.CSRVT_AttributeString _
            , winProps.QV10_SidelitePanel_FiberglassSideliteStyleAnswer, RuleSections.CSRS_Product _
            , "Sidelite Panel", "Fiberglass Sidelite Style")) = "Craftsman Sidelite") Then
            ' The rc passed in is still the caller's value, because the 65056 branch cannot also
            ' have run for these answers.
            rc = GetWindowInstructionValue_Case616_R65058(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Returns the rc from whichever branch ran, or the caller's rc unchanged when neither
        ' condition held.
        Return rc

    End Function

#End Region

End Class
