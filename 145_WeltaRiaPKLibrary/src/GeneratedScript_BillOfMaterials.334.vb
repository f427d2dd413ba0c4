' Builds an instruction value string for group 829 window instruction rules. It runs a fixed
' sequence of rules and appends a code segment to rc for each rule whose conditions hold.
' Conditions compare question answers held on winProps, read through CSRuleVariableValue with
' oRule, and two custom conditions named DoesAssemblyNameContainExteriorRow and
' DoesAssemblyNameContainInteriorRow. Each custom condition is computed at most once per call and
' cached on winProps through a paired CF_ value and CFNotSet_ flag, so later rules that need it
' read the stored result. Every appended segment is logged through an AddHistoryLogEntry method
' with the rule ID and the running rc, and the concatenated rc is returned.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Interface
Imports ZALDETIA.BomLib.BomLibInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Instruction Value Rules (829)"
    ''' <summary>
    ''' Segments are appended in the fixed order of the rule blocks below, so moving a block changes
    ''' the output string. rc keeps whatever prefix the caller passed and is only ever extended.
    ''' Worked example: exterior color "White #141", exterior row true, interior row false and
    ''' glazing "Single Exterior &amp; Interior" give rc &amp; "WH" &amp; "P" &amp; "E" &amp; "S"
    ''' &amp; (table 532 value) &amp; "-". AssemblyID and InstructionID reach only the history log
    ''' calls, and every rule ID is a literal.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R69207(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the segment from the most recent matching rule. Each match overwrites it, and it
        ' is not returned; only rc is.
        Dim result As String = String.Empty
        Dim resultAttr As String = ""

        ' Shared by all rule blocks. Each block assigns it afresh before testing, so a match never
        ' carries over from one rule to the next.
        Dim bMatched As Boolean
        ' Receives the table lookup or custom function output for the rules that don't append a
        ' literal.
        Dim rvDBValue As String
        ' Key read from a glass type answer by CSRuleVariableValue and then passed to
        ' DataAccess.LookupAttribute.
        Dim lutKey As String

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(69209, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, _
                                RuleSections.rsQuestionVariable, "Base Color", "Exterior Aluminum Base Color")) = _
                    "White #141"

        ' Rule 69207 appends "WH" when the exterior aluminum color is one of three white values
        ' and the exterior row check is true. Each alternative pairs one color with that same row
        ' check.
        If bMatched Then
            ' Lazy cache: the custom condition runs only while the not-set flag is true. The value
            ' is stored before the flag is cleared, so if CustomCondition throws, the flag stays
            ' set and a later check calls it again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                ' The custom condition receives oAttributes wrapped in a new parameter object, so
                ' its result depends on those attributes and not on any winProps answer.
                winProps.CF_DoesAssemblyNameContainExteriorRow = _
                    CustomCondition("DoesAssemblyNameContainExteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            ' A color match alone is not enough; the cached row result decides. A white color on
            ' an assembly without the exterior row therefore falls through to the next
            ' alternative.
            bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If

        ' Alternatives are tried in order and only while nothing has matched. This gives an OR
        ' across the color values, each one ANDed with the row check.
        If Not (bMatched) Then
            ' Reached when the first alternative failed, whether on the color comparison or on the
            ' row check.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                    winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, _
                                    RuleSections.rsQuestionVariable, "Base Color", "Exterior Aluminum Base Color")) = _
                       "White #137 (Cream)"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If

        If Not (bMatched) Then
            ' Third and last white value, tested only if both earlier alternatives failed.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                    winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, _
                                    RuleSections.rsQuestionVariable, "Base Color", "Exterior Aluminum Base Color")) = _
                       "White (K-1285)"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If


        ' On a match the literal is appended to rc and logged with the same code. The log receives
        ' rc after the append, so it shows the accumulated string up to and including this rule.
        If bMatched Then
            result = "WH"
            rc &= result
            AddHistoryLogEntryStandardValueRule(69209, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "WH")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(69208, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, _
                                RuleSections.rsQuestionVariable, "Base Color", "Exterior Aluminum Base Color")) = _
                   "Commercial Brown (A19)"
        ' Rule 69208 follows the pattern of 69207 for the exterior color and appends "BR" for
        ' either of two brown values, again gated by the exterior row check.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = _
                    CustomCondition("DoesAssemblyNameContainExteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If

        If Not (bMatched) Then
            ' Second brown alternative, tried only when the first failed on either the color or
            ' the row check.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                    winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, _
                                    RuleSections.rsQuestionVariable, "Base Color", "Exterior Aluminum Base Color")) = _
                       "Commercial Brown (K-7390)"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If

        ' Appends "BR" and logs it under rule 69208.
        If bMatched Then
            result = "BR"
            rc &= result
            AddHistoryLogEntryStandardValueRule(69208, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "BR")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(69205, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, _
                                RuleSections.rsQuestionVariable, "Base Color", "Interior Aluminum Base Color")) = _
                   "White #141"
        ' Rules 69205 and 69206 repeat the white and brown tests for the interior aluminum color,
        ' gated by the interior row check. The interior white list has two values and does not
        ' include "White #137 (Cream)". Because exterior and interior rules are separate, rc can
        ' receive two color codes, for example "WH" from the exterior and then "BR" from the
        ' interior.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = _
                    CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If

        If Not (bMatched) Then
            ' Second and last interior white value, tried only if the first alternative failed.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                    winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, _
                                    RuleSections.rsQuestionVariable, "Base Color", "Interior Aluminum Base Color")) = _
                       "White (K-1285)"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If


        ' Appends "WH" under rule 69205.
        If bMatched Then
            result = "WH"
            rc &= result
            AddHistoryLogEntryStandardValueRule(69205, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "WH")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(69206, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, _
                                RuleSections.rsQuestionVariable, "Base Color", "Interior Aluminum Base Color")) = _
                   "Commercial Brown (A19)"
        ' Rule 69206 matches either interior brown value combined with the interior row check.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = _
                    CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If

        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.VARIABLE, _
                                    winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, _
                                    RuleSections.rsQuestionVariable, "Base Color", "Interior Aluminum Base Color")) = _
                       "Commercial Brown (K-7390)"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If

        ' Appends "BR" under rule 69206.
        If bMatched Then
            result = "BR"
            rc &= result
            AddHistoryLogEntryStandardValueRule(69206, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "BR")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        bMatched = True

        ' Rule 70237 has no condition, so "P" is appended on every call. oRule is not reset before
        ' it and still holds the main properties set for 69206, but none of the calls in this
        ' block are passed oRule.
        If bMatched Then
            result = "P"
            rc &= result
            AddHistoryLogEntryStandardValueRule(70237, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "P")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            ' Rule 70238 appends "E" when the exterior row check holds. If neither exterior color
            ' rule reached its row check, this is the first place CustomCondition runs for that
            ' check in this call.
            winProps.CF_DoesAssemblyNameContainExteriorRow = _
                CustomCondition("DoesAssemblyNameContainExteriorRow", _
                    New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' No question answer gates this rule; only the cached exterior row result does.
        bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow

        ' Appends "E" under rule 70238.
        If bMatched Then
            result = "E"
            rc &= result
            AddHistoryLogEntryStandardValueRule(70238, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "E")
        End If
        ''***************************************
        '' Set Rule Info
        ''***************************************
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            ' Rule 70239 is the interior counterpart and appends "I". When both row checks are
            ' true, "E" and then "I" are appended.
            winProps.CF_DoesAssemblyNameContainInteriorRow = _
                CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow

        ' Appends "I" under rule 70239.
        If bMatched Then
            result = "I"
            rc &= result
            AddHistoryLogEntryStandardValueRule(70239, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "I")
        End If


        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(72175, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Thermo Exterior Single Interior"
        ' Rule 72175 appends "S" when one of four glazing alternatives holds. "Thermo Exterior
        ' Single Interior" and "Interior Set Only, Single" need the interior row. "Single Exterior
        ' & Interior" needs no row check. "Exterior Set Only, Single" needs the exterior row.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = _
                    CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            ' Here "Thermo Exterior Single Interior" is paired with the interior row check. Rule
            ' 72176 pairs the same answer with the exterior row check, so one glazing answer can
            ' yield "S", "T" or both, depending on which rows the assembly name check reports.
            bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If


        If Not (bMatched) Then
            ' Second alternative, also gated by the interior row check.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Interior Set Only, Single"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If


        ' "Single Exterior & Interior" matches on the answer alone, without consulting either row
        ' check.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Single Exterior & Interior"
        End If

        ' Last alternative, gated by the exterior row check instead of the interior one.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Exterior Set Only, Single"

            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If

        End If

        ' Appends "S" under rule 72175.
        If bMatched Then
            result = "S"
            rc &= result
            AddHistoryLogEntryStandardValueRule(72175, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "S")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(72176, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Thermo Exterior Single Interior"

        ' Rule 72176 appends "T" for four glazing alternatives. "Thermo Exterior Single Interior"
        ' and "Exterior Set Only, Thermo" need the exterior row. "Thermo Exterior & Interior"
        ' needs neither row check. "Interior Set Only, Thermo" needs the interior row.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = _
                    CustomCondition("DoesAssemblyNameContainExteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If

        If Not (bMatched) Then

            ' Second alternative, gated by the exterior row check like the first.
            bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                      "Exterior Set Only, Thermo"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If

        ' Matches on the answer alone, as "Single Exterior & Interior" does in rule 72175.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Thermo Exterior & Interior"

        End If

        ' Final alternative, gated by the interior row check.
        If Not (bMatched) Then

            bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                  "Interior Set Only, Thermo"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                                New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If

        End If

        ' Appends "T" under rule 72176.
        If bMatched Then
            result = "T"
            rc &= result
            AddHistoryLogEntryStandardValueRule(72176, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, "T")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(72173, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            ' Rule 72173 appends a value read from lookup table 532 when the exterior row check
            ' holds. No question answer gates this rule.
            winProps.CF_DoesAssemblyNameContainExteriorRow = _
                CustomCondition("DoesAssemblyNameContainExteriorRow", _
                    New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow

        If bMatched Then
            ' oRule is configured for the lookup before CSRuleVariableValue runs, and that call is
            ' passed rsLookupTable instead of rsQuestionVariable. The table number 532 set here
            ' matches the "532" passed to DataAccess.LookupAttribute below, so the two must change
            ' together.
            oRule.SetLookupProperties(435, 532, "Smart Code Glass 2PLUS2 Ext")
            lutKey = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV12_Glass_ExteriorPanelGlassTypeAnswer", _
                                     RuleVariableTypes.VARIABLE, _
                                     winProps.QV12_Glass_ExteriorPanelGlassTypeAnswer, _
                                     RuleSections.rsLookupTable, "Glass", "Exterior Panel Glass Type"))
            ' The key comes from the exterior panel glass type answer, and the two empty strings
            ' fill the middle parameters. The returned value is appended to rc as it is.
            rvDBValue = _
                DataAccess.LookupAttribute(lutKey, String.Empty, String.Empty, _
                                            "532")
            result = rvDBValue
            rc &= result
            ' Logged as a lookup table rule, with the table description as the last argument
            ' rather than the appended value.
            AddHistoryLogEntryLookupTableRule(72173, rc, AssemblyID, _
                                  InstructionID, -1, -1, _
                                  BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, _
                                  "Smart Code Glass 2PLUS2 Ext")
        End If

        ' Rule 72361 is the interior counterpart of 72173. It uses table 533 and the interior
        ' panel glass type, gated by the interior row check. When both rows are reported, the
        ' table 532 value comes before the table 533 value in rc.
        oRule.SetMainProperties(72361, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = _
                CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow

        If bMatched Then
            ' As in rule 72173, the 533 set here and the "533" string passed to LookupAttribute
            ' refer to the same table.
            oRule.SetLookupProperties(436, 533, "Smart Code Glass 2PLUS2 Int")
            lutKey = _
                CSRuleVariableValue(oRule, _
                   New RuleVariable("QV13_Glass_InteriorPanelGlassTypeAnswer", _
                       RuleVariableTypes.VARIABLE, _
                       winProps.QV13_Glass_InteriorPanelGlassTypeAnswer, _
                       RuleSections.rsLookupTable, "Glass", "Interior Panel Glass Type"))
            ' Key read from the interior panel glass type answer, looked up in table 533.
            rvDBValue = _
                DataAccess.LookupAttribute(lutKey, String.Empty, String.Empty, _
                                            "533")
            ' Appended as returned, right after any table 532 value.
            result = rvDBValue
            rc &= result
            AddHistoryLogEntryLookupTableRule(72361, rc, AssemblyID, _
                                  InstructionID, -1, -1, _
                                  BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, _
                                  "Smart Code Glass 2PLUS2 Int")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(72359, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                   "Thermo Exterior Single Interior"


        ' Rule 72359 has the same four alternatives and row checks as rule 72175. With unchanged
        ' answers and cached row results, it matches exactly when "S" was appended, and it appends
        ' "-" after any lookup values added between the two rules.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = _
                    CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If

        If Not (bMatched) Then
            ' Second alternative, gated by the interior row check.
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Interior Set Only, Single"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If


        ' Matches on the answer alone, as in rule 72175.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Single Exterior & Interior"
        End If

        ' Last alternative, gated by the exterior row check.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Exterior Set Only, Single"

            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If

        End If

        ' Appends "-" under rule 72359, with the same literal passed as the log's last argument.
        If bMatched Then
            result = "-"
            rc &= result
            AddHistoryLogEntryStandardValueRule(72359, rc, AssemblyID, InstructionID, _
                                -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMInstruction, _
                                "-")
        End If

        ''***************************************
        '' Set Rule Info
        ''***************************************
        oRule.SetMainProperties(72360, 0, 829, 0, 0, 0)

        ''***************************************
        '' Global Condition
        ''***************************************
        bMatched = _
                    CSRuleVariableValue(oRule, _
                            New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                             winProps.QV11_Glass_GlazingMethodAnswer, _
                                             RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                               "Thermo Exterior Single Interior"

        ' Rule 72360 repeats the alternatives and row checks of rule 72176, so with unchanged
        ' answers it matches when "T" was appended. Instead of a literal, it appends the output of
        ' a custom function.
        If bMatched Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = _
                    CustomCondition("DoesAssemblyNameContainExteriorRow", _
                        New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If

        If Not (bMatched) Then

            ' Second alternative, gated by the exterior row check.
            bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                      "Exterior Set Only, Thermo"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = _
                        CustomCondition("DoesAssemblyNameContainExteriorRow", _
                            New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If

        ' Matches on the answer alone, as in rule 72176.
        If Not (bMatched) Then
            bMatched = _
                CSRuleVariableValue(oRule, _
                    New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                     winProps.QV11_Glass_GlazingMethodAnswer, _
                                     RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                       "Thermo Exterior & Interior"

        End If

        If Not (bMatched) Then

            ' Final alternative, gated by the interior row check.
            bMatched = _
            CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.VARIABLE, _
                                 winProps.QV11_Glass_GlazingMethodAnswer, _
                                 RuleSections.rsQuestionVariable, "Glass", "Glazing Method")) = _
                  "Interior Set Only, Thermo"
            If bMatched Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = _
                        CustomCondition("DoesAssemblyNameContainInteriorRow", _
                                New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatched = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If

        End If

        ' CustomBOMValue is passed only oAttributes wrapped in a parameter object. None of the
        ' answers tested above are handed to it, and its output is appended as returned.
        If (bMatched) Then
            rvDBValue = CustomBOMValue("GenerateSliderGrillSmartCode", _
                                    New CustomBOMValueParam(oAttributes))
            result = rvDBValue
            rc &= result
            ' Logged as a custom function rule under 72360, with the function name as the last
            ' argument.
            AddHistoryLogEntryCustomFunctionRule(72360, rc, _
                                AssemblyID, InstructionID, _
                                -1, -1, _
                                BomHistoryActions.Add, _
                                BomHistoryTargets.BOMInstruction, _
                                "GenerateSliderGrillSmartCode")
        End If

        ' Returns the caller's prefix plus every appended segment; the last value of result is
        ' discarded. Even when no conditional rule matches, rc is still extended by "P" from rule
        ' 70237.
        Return rc
    End Function

#End Region

End Class
