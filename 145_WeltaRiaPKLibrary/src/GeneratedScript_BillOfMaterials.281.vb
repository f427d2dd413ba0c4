' Builds one text code for a window BOM instruction in product case 551 by appending short
' segments in a fixed order: a material letter, width digits, a separator, a style code, a
' separator, finish letters, then optional suffixes. A single function runs a long chain of
' independent If blocks. Each block that fires appends its segment to rc and writes a history
' entry with its rule id, the running value and the segment. Two objects carry shared state:
' oRule, whose main and lookup properties each block sets before reading rule variables, and
' winProps, whose CF_ fields cache custom-condition results behind CFNotSet_ flags. Some segments
' come from helper functions of the same partial class, which take the current rc and return the
' new one.
Imports WeltaRia.DataAccess
Imports WeltaRia.ShopManagement


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Level BOM Value Rule Script Functions"

    ''' <summary>
    ''' Returns the finished code. The incoming rc is never read, because the first block always
    ''' overwrites it, so the result depends only on winProps, oAttributes, AssemblyID and the rule
    ''' data. AssemblyID and InstructionID are passed to every history entry and to every helper.
    ''' AssemblyID also selects the door-closer case at the end.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551_S1(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV551, _
              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the current block's segment separately from rc, so the same text can be appended
        ' and also passed as the last argument of the history entry.
        Dim sInstructions As String = String.Empty
        ' Receives the number from FormatAsSingle in the two rounding steps of the 12 and 14 width
        ' blocks; nothing else uses it.
        Dim DecimalValue As Single = 0.0
        ' Key for a lookup-table read; each lookup block sets it from a question answer just
        ' before calling LookupAttribute.
        Dim LookupValue As String = ""
        ' Used to build compound conditions step by step, so later tests and their CustomCondition
        ' calls are skipped once the outcome is settled.
        Dim bCondition As Boolean

#Region "Simple Instruction"

        ' This block always runs and assigns rather than appends, so any rc passed in is discarded
        ' and every code starts as "S".
        If True Then
            sInstructions = "S"
            rc = sInstructions

            ' Logged as Add, while every later entry is Change, because this is where the value is
            ' first created. No SetMainProperties call comes first because no rule variable is
            ' read.
            AddHistoryLogEntryStandardValueRule(45343, rc, AssemblyID, InstructionID, , , BomHistoryActions.Add, BomHistoryTargets.ValueText, "S")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' oRule is handed to every CSRuleVariableValue call, so each block that reads rule
        ' variables stamps its own rule id on it first. Blocks that read none skip this, and oRule
        ' keeps the previous block's id.
        oRule.SetMainProperties(60516, 0, 551)

        ' For fiberglass the "S" is replaced, not extended, by "F". The code therefore always
        ' begins with exactly one material letter, and every material other than Fiberglass keeps
        ' "S".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" Then
            sInstructions = "F"
            rc = sInstructions
            AddHistoryLogEntryStandardValueRule(60516, rc, AssemblyID, InstructionID, , , BomHistoryActions.Add, BomHistoryTargets.ValueText, "F")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Lazy cache: CustomCondition runs at most once per winProps object. After the result is
        ' stored the NotSet flag is cleared, so this block, the routing blocks below and any later
        ' call sharing winProps all read the stored value. Without the flag update the condition
        ' would be evaluated again on every read.
        If winProps.CFNotSet_IsSlabCallWidth12 Then
            winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth12 = False
        End If

        ' Appends the width digits after the material letter, so "S" becomes "S12" and "F" becomes
        ' "F12".
        If winProps.CF_IsSlabCallWidth12 Then
            sInstructions = "12"
            rc = rc & sInstructions

            ' rc is rewritten only when FormatAsSingle accepts the whole current text. In that
            ' case the number is rounded to one decimal, to the nearest, and turned back into text
            ' with SingleToString. Only the 12 and 14 width blocks have this step.
            If FormatAsSingle(rc, DecimalValue) Then
                rc = SingleToString(Round(DecimalValue, 1, RoundingDirections.Nearest))
            End If

            ' The history target is ValueText with action Change, since rc already exists; the
            ' last argument records only the digits just appended.
            AddHistoryLogEntryStandardValueRule(51190, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "12")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Each width has its own CF_ and CFNotSet_ pair, so the width conditions are cached and
        ' evaluated independently of one another.
        If winProps.CFNotSet_IsSlabCallWidth14 Then
            winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth14 = False
        End If

        ' Nothing here excludes the other width blocks. If two width conditions are both true,
        ' both digit strings are appended, in block order.
        If winProps.CF_IsSlabCallWidth14 Then
            sInstructions = "14"
            rc = rc & sInstructions

            If FormatAsSingle(rc, DecimalValue) Then
                rc = SingleToString(Round(DecimalValue, 1, RoundingDirections.Nearest))
            End If

            AddHistoryLogEntryStandardValueRule(51189, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "14")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' From this width on, the blocks append without the FormatAsSingle rounding step.
        If winProps.CFNotSet_IsSlabCallWidth24 Then
            winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth24 = False
        End If

        ' The digits are appended as text, so "S" followed by a true 24 condition gives "S24".
        If winProps.CF_IsSlabCallWidth24 Then
            sInstructions = "24"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51182, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "24")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same cached pattern. The custom condition is only evaluated here the first time a given
        ' winProps passes through.
        If winProps.CFNotSet_IsSlabCallWidth28 Then
            winProps.CF_IsSlabCallWidth28 = CustomCondition("IsSlabCallWidth28", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth28 = False
        End If

        If winProps.CF_IsSlabCallWidth28 Then
            sInstructions = "28"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51183, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "28")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' The 29 result cached here is read again by both routing blocks further down, which then
        ' find the flag already cleared.
        If winProps.CFNotSet_IsSlabCallWidth29 Then
            winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth29 = False
        End If

        If winProps.CF_IsSlabCallWidth29 Then
            sInstructions = "29"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51081, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "29")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same cached pattern as the other widths, with its own history rule id.
        If winProps.CFNotSet_IsSlabCallWidth30 Then
            winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth30 = False
        End If

        If winProps.CF_IsSlabCallWidth30 Then
            sInstructions = "30"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51184, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "30")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same cached pattern; rule id 51185 is logged when it fires.
        If winProps.CFNotSet_IsSlabCallWidth32 Then
            winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth32 = False
        End If

        If winProps.CF_IsSlabCallWidth32 Then
            sInstructions = "32"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51185, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "32")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same cached pattern; rule id 51186 is logged when it fires.
        If winProps.CFNotSet_IsSlabCallWidth34 Then
            winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth34 = False
        End If

        If winProps.CF_IsSlabCallWidth34 Then
            sInstructions = "34"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51186, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "34")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' The 36 block comes before the 35 block, so when several widths fire the digit order
        ' follows block order, not numeric order.
        If winProps.CFNotSet_IsSlabCallWidth36 Then
            winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth36 = False
        End If

        If winProps.CF_IsSlabCallWidth36 Then
            sInstructions = "36"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51187, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "36")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' The 35 result cached here is read again by both routing blocks below, as the 29 result
        ' is.
        If winProps.CFNotSet_IsSlabCallWidth35 Then
            winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth35 = False
        End If

        If winProps.CF_IsSlabCallWidth35 Then
            sInstructions = "35"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51080, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "35")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Last width block; its digits follow any width digits already appended.
        If winProps.CFNotSet_IsSlabCallWidth42 Then
            winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabCallWidth42 = False
        End If

        If winProps.CF_IsSlabCallWidth42 Then
            sInstructions = "42"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(51188, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "42")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Compared as exact strings, including the inch marks and the trailing decimal (each
        ' doubled quote in the literal is one quote character). Any difference in spacing or text
        ' makes the test false.
        bCondition = winProps.DV3_CallWidthAnswer = "29"" (28"" x 75 7/8"")29.625"

        If Not bCondition Then
            bCondition = winProps.DV3_CallWidthAnswer = "35"" (34"" x 75 7/8"")35.625"
        End If

        ' The custom conditions are consulted only when both answer comparisons fail. The 29 and
        ' 35 caches were already filled by the width blocks above, so here the stored results are
        ' read without calling CustomCondition again.
        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth29 Then
                winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlabCallWidth29 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth29
        End If

        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth35 Then
                winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlabCallWidth35 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth35
        End If

        ' R68799 receives the current rc and returns its replacement, so its output follows the
        ' width digits.
        If bCondition Then
            rc = GetWindowInstructionValue_Case551_R68799(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' This test is the exact negation of the previous one: both answers differ and both custom
        ' conditions are false. With winProps unchanged between the two tests, exactly one of
        ' R68799 and R68800 runs. For example, answer "29"" (28"" x 75 7/8"")29.625" goes to
        ' R68799, and any other answer with both flags false goes to R68800.
        bCondition = Not (winProps.DV3_CallWidthAnswer = "29"" (28"" x 75 7/8"")29.625") _
            AndAlso Not (winProps.DV3_CallWidthAnswer = "35"" (34"" x 75 7/8"")35.625")

        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth29 Then
                winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlabCallWidth29 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth29
        End If

        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth35 Then
                winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlabCallWidth35 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth35
        End If

        ' R68800 also takes and returns rc, so it controls what sits between the width digits and
        ' the first separator.
        If bCondition Then
            rc = GetWindowInstructionValue_Case551_R68800(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' This separator is always appended and divides the width part from the style part.
        If True Then
            sInstructions = "-"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45355, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "-")
        End If

#End Region


#Region "New Lookup Table Rule Condition Statement Child"

        ' In a lookup-table rule, SetLookupProperties names the table, and the attribute id passed
        ' to LookupAttribute ("44") matches the second value given to SetLookupProperties.
        oRule.SetMainProperties(45420, 0, 551)

        ' Non-INTDoor steel units get their code from the door panel's steel slab style. The tests
        ' read answers with RuleSections.Condition, but the lookup key here is read with
        ' RuleSections.Action.
        If winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" Then
            oRule.SetLookupProperties(24, 44, "Panel Slab Styles Code")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV6_DoorPanel_SteelSlabStyleAnswer, RuleSections.Action, "Door Panel", "Steel Slab Style"))
            ' Whatever LookupAttribute returns is appended unchanged. An empty result leaves rc as
            ' it was, but the history entry is still written.
            sInstructions = DataAccess.LookupAttribute(LookupValue, "", "", "44")
            rc = rc & sInstructions
            AddHistoryLogEntryLookupTableRule(45420, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "Panel Slab Styles Code")
        End If

#End Region


#Region "New Lookup Table Rule Condition Statement Child"

        oRule.SetMainProperties(60515, 0, 551)

        ' Steel and Fiberglass are equality tests on the same answer, so at most one of these two
        ' door-panel lookups fires for a non-INTDoor unit.
        If winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" Then
            oRule.SetLookupProperties(383, 447, "Fiberglass Slab Style codes")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_FiberglassSlabStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV7_DoorPanel_FiberglassSlabStyleAnswer, RuleSections.Action, "Door Panel", "Fiberglass Slab Style"))
            sInstructions = DataAccess.LookupAttribute(LookupValue, "", "", "447")
            rc = rc & sInstructions
            AddHistoryLogEntryLookupTableRule(60515, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "Fiberglass Slab Style codes")
        End If

#End Region


#Region "New Lookup Table Rule Condition Statement Child"

        oRule.SetMainProperties(45421, 0, 551)

        ' AndAlso binds tighter than OrElse, so this reads as (INTDoor, call width > 0, Steel) or
        ' (INTDoor, call width < 0, panel width <= 13.875, Steel). A call width of exactly 0
        ' matches neither branch. For example, INTDoor with call width -1, panel width 12 and
        ' Steel runs the lookup. With panel width 14 the lookup is skipped and the 6P/2PBT/FL
        ' blocks apply instead.
        If winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue > 0 _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" _
           OrElse winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue < 0 _
           AndAlso winProps.DV9_PanelWidthValue <= 13.875 _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" Then
            ' INTDoor units are keyed by the sidelite panel's style rather than the door panel's;
            ' attribute id 330 matches the table set here.
            oRule.SetLookupProperties(284, 330, "Panel Slab Styles Codes Sidelite ")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Action, "Sidelite Panel", "Steel Sidelite Style"))
            sInstructions = DataAccess.LookupAttribute(LookupValue, "", "", "330")
            rc = rc & sInstructions
            AddHistoryLogEntryLookupTableRule(45421, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "Panel Slab Styles Codes Sidelite ")
        End If

#End Region


#Region "New Lookup Table Rule Condition Statement Child"

        ' Same shape as the steel sidelite block but for fiberglass; the material answer makes the
        ' two blocks exclusive.
        oRule.SetMainProperties(60517, 0, 551)

        If winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue > 0 _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           OrElse winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue < 0 _
           AndAlso winProps.DV9_PanelWidthValue <= 13.875 _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" Then
            oRule.SetLookupProperties(382, 444, "Fiberglass Sidelite Style Codes")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_FiberglassSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV12_SidelitePanel_FiberglassSideliteStyleAnswer, RuleSections.Action, "Sidelite Panel", "Fiberglass Sidelite Style"))
            sInstructions = DataAccess.LookupAttribute(LookupValue, "", "", "444")
            rc = rc & sInstructions
            AddHistoryLogEntryLookupTableRule(60517, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "Fiberglass Sidelite Style Codes")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(86232, 0, 551)

        ' Four alternatives joined by OrElse. INTDoor units test the fiberglass sidelite style and
        ' other units test the fiberglass slab style, each against "Craftsman TL" or "Craftsman
        ' DC". Every branch requires Fiberglass, so steel units never get "CRAFT".
        If winProps.iPType = ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_FiberglassSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV12_SidelitePanel_FiberglassSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Style")) = "Craftsman TL" _
          OrElse winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_FiberglassSlabStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV7_DoorPanel_FiberglassSlabStyleAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Style")) = "Craftsman TL" _
          OrElse winProps.iPType = ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_FiberglassSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV12_SidelitePanel_FiberglassSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Style")) = "Craftsman DC" _
          OrElse winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_FiberglassSlabStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV7_DoorPanel_FiberglassSlabStyleAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Style")) = "Craftsman DC" Then
            sInstructions = "CRAFT"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(86232, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "CRAFT")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(58478, 0, 551)

        ' Covers INTDoor units with a negative call width and a panel width above 13.875, which is
        ' the case the steel sidelite lookup leaves out. The IsNullOrEmpty test comes first, so
        ' AndAlso stops before IndexOf is called on an empty answer. The match is a
        ' case-insensitive substring, so any style containing "36" appends "6P".
        If winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue < 0 _
          AndAlso winProps.DV9_PanelWidthValue > 13.875 _
          AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style"))) _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style")).IndexOf("36", StringComparison.InvariantCultureIgnoreCase) > -1 Then
            sInstructions = "6P"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(58478, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "6P")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(58479, 0, 551)

        ' This block is independent of the "36" block. A style containing both "36" and "48" would
        ' append "6P" and then "2PBT".
        If winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue < 0 _
         AndAlso winProps.DV9_PanelWidthValue > 13.875 _
         AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style"))) _
         AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style")).IndexOf("48", StringComparison.InvariantCultureIgnoreCase) > -1 Then
            sInstructions = "2PBT"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(58479, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "2PBT")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same guard and case-insensitive substring test, for "Flush".
        oRule.SetMainProperties(58480, 0, 551)

        ' "flush" in any letter case matches. Unlike the lookups above, these three blocks do not
        ' test the slab material.
        If winProps.iPType = ProductTypes.INTDoor AndAlso winProps.DV8_CallWidthValue < 0 _
         AndAlso winProps.DV9_PanelWidthValue > 13.875 _
         AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style"))) _
         AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Steel Sidelite Style")).IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) > -1 Then
            sInstructions = "FL"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(58480, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "FL")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' This second separator is always appended and divides the style part from the finish
        ' part.
        If True Then
            sInstructions = "-"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45422, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "-")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Steel units get "W" whatever their texture. Fiberglass units get their texture letters
        ' from the next four blocks instead.
        oRule.SetMainProperties(45356, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" Then
            sInstructions = "W"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45356, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "W")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(60518, 0, 551)

        ' Fires for fiberglass when either the door slab texture or the sidelite texture is
        ' "Smooth". The texture blocks test door and sidelite separately, so different textures
        ' append both codes; for example, a Smooth door with a Woodgrain Oak sidelite gives
        ' "SMWO".
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_FiberglassSlabTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV13_DoorPanel_FiberglassSlabTextureAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Texture")) = "Smooth" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_SidelitePanel_FiberglassSideliteTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_SidelitePanel_FiberglassSideliteTextureAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Texture")) = "Smooth" Then
            sInstructions = "SM"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(60518, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "SM")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same door-or-sidelite test, for "Woodgrain Oak".
        oRule.SetMainProperties(60519, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_FiberglassSlabTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV13_DoorPanel_FiberglassSlabTextureAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Texture")) = "Woodgrain Oak" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_SidelitePanel_FiberglassSideliteTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_SidelitePanel_FiberglassSideliteTextureAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Texture")) = "Woodgrain Oak" Then
            sInstructions = "WO"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(60519, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "WO")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same door-or-sidelite test, for "Woodgrain Mahogany".
        oRule.SetMainProperties(60520, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_FiberglassSlabTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV13_DoorPanel_FiberglassSlabTextureAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Texture")) = "Woodgrain Mahogany" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_SidelitePanel_FiberglassSideliteTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_SidelitePanel_FiberglassSideliteTextureAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Texture")) = "Woodgrain Mahogany" Then
            sInstructions = "WM"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(60520, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "WM")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Same door-or-sidelite test, for "Woodgrain Fir"; it is the last of the texture blocks.
        oRule.SetMainProperties(60521, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_FiberglassSlabTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV13_DoorPanel_FiberglassSlabTextureAnswer, RuleSections.Condition, "Door Panel", "Fiberglass Slab Texture")) = "Woodgrain Fir" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_SidelitePanel_FiberglassSideliteTextureAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_SidelitePanel_FiberglassSideliteTextureAnswer, RuleSections.Condition, "Sidelite Panel", "Fiberglass Sidelite Texture")) = "Woodgrain Fir" Then
            sInstructions = "WF"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(60521, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "WF")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Depends only on the series id, so it can fire for either material. No rule variable is
        ' read, so oRule keeps the previous block's id while history logs 45357.
        If winProps.iSeriesID = 17 Then
            sInstructions = "LD"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45357, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "LD")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' Colors are matched by exact text. "PR" and "PX" both require steel, and one answer
        ' cannot equal both strings, so at most one of them is appended.
        oRule.SetMainProperties(45358, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ColorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV16_ColorFinish_ColorAnswer, RuleSections.Condition, "Color / Finish", "Color")) = "Primed" Then
            sInstructions = "PR"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45358, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "PR")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' "White #141" must match character for character, including the "#".
        oRule.SetMainProperties(45359, 0, 551)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Steel" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ColorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV16_ColorFinish_ColorAnswer, RuleSections.Condition, "Color / Finish", "Color")) = "White #141" Then
            sInstructions = "PX"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45359, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "PX")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' The two hardware blocks pass 0 as the third SetMainProperties value, where the other
        ' blocks pass 551.
        oRule.SetMainProperties(88210, 0, 0)

        ' Non-INTDoor units whose hardware type is one of the three multipoint answers are handed
        ' to R88210, which returns the new rc.
        If winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "Multipoint Lock Installed" _
          OrElse winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active" _
          OrElse winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)" Then
            rc = GetWindowInstructionValue_Case551_R88210(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(88208, 0, 0)

        ' This is the exact complement of the previous condition: INTDoor units, or other units
        ' whose hardware is none of the three multipoint answers. With the same answer and product
        ' type, exactly one of R88210 and R88208 runs. For example, "Multipoint Lock Installed" on
        ' an INTDoor goes to R88208, because the INTDoor term alone is enough here.
        If winProps.iPType = ProductTypes.INTDoor _
         OrElse winProps.iPType <> ProductTypes.INTDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) <> "Multipoint Lock Installed" _
         AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) <> "Multipoint Lock Installed (Active Only)" _
         AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV18_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) <> "MP Active / Dummy Handleset Semi-Active" Then
            rc = GetWindowInstructionValue_Case551_R88208(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        ' The main properties are set again because the hardware helpers receive oRule.
        oRule.SetMainProperties(45406, 0, 551)

        ' Fire-rated units get "-FR", which carries its own leading hyphen since no separator
        ' precedes it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_FireRatedDoorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV20_UnitType_FireRatedDoorAnswer, RuleSections.Condition, "Unit Type", "Fire Rated Door")) = "Yes" Then
            sInstructions = "-FR"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45406, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "-FR")
        End If

#End Region


#Region "New Value Rule Condition Statement Child"

        oRule.SetMainProperties(45418, 0, 551)

        ' First door-closer case: assembly 17, and a non-empty prep answer that contains
        ' "Recieve", exactly as written here, in any letter case. The empty check comes first so
        ' IndexOf is only reached on real text.
        bCondition = AssemblyID = 17 _
            AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar"))) _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar")).IndexOf("Recieve", StringComparison.InvariantCultureIgnoreCase) > -1

        ' The custom conditions are evaluated only after the assembly and answer tests pass, and
        ' both must be false. "AcI621Cf" is checked first, and if it is true "AcI621Csa" is never
        ' evaluated.
        If bCondition Then
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If
            bCondition = Not winProps.CF_AcI621Cf
        End If

        If bCondition Then
            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If
            bCondition = Not winProps.CF_AcI621Csa
        End If

        ' The same test is repeated for assemblies 30, 31 and 32, each only if every earlier
        ' attempt failed. AssemblyID has one value, so at most one attempt can pass its id test.
        ' For example, AssemblyID 30 with answer "Recieve closer" and both custom conditions false
        ' fails the 17 attempt on the id, passes this one, and gets "-DC".
        If Not bCondition Then
            bCondition = AssemblyID = 30 _
                AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar"))) _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar")).IndexOf("Recieve", StringComparison.InvariantCultureIgnoreCase) > -1

            If bCondition Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bCondition = Not winProps.CF_AcI621Cf
            End If

            If bCondition Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bCondition = Not winProps.CF_AcI621Csa
            End If
        End If

        ' Third attempt, for assembly 31. It runs only when the 17 and 30 attempts both ended
        ' false.
        If Not bCondition Then
            bCondition = AssemblyID = 31 _
                AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar"))) _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar")).IndexOf("Recieve", StringComparison.InvariantCultureIgnoreCase) > -1

            If bCondition Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bCondition = Not winProps.CF_AcI621Cf
            End If

            If bCondition Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bCondition = Not winProps.CF_AcI621Csa
            End If
        End If

        ' Fourth attempt, for assembly 32. Any other AssemblyID leaves bCondition false.
        If Not bCondition Then
            bCondition = AssemblyID = 32 _
                AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar"))) _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Condition, "Hardware", "Slab Prep for Door Closer/Panic Bar")).IndexOf("Recieve", StringComparison.InvariantCultureIgnoreCase) > -1

            If bCondition Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bCondition = Not winProps.CF_AcI621Cf
            End If

            If bCondition Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bCondition = Not winProps.CF_AcI621Csa
            End If
        End If

        ' "-DC" is the last segment appended, so it follows "-FR" when both apply.
        If bCondition Then
            sInstructions = "-DC"
            rc = rc & sInstructions
            AddHistoryLogEntryStandardValueRule(45418, rc, AssemblyID, InstructionID, , , BomHistoryActions.Change, BomHistoryTargets.ValueText, "-DC")
        End If

#End Region

        ' For example, a non-INTDoor steel unit with only the 36 width condition true, no matching
        ' call-width answer, color "Primed" and a series other than 17 returns "S36", then
        ' R68800's text, "-", the steel slab style code, "-", "WPR", then the hardware helper's
        ' text.
        Return rc
    End Function

#End Region


End Class
