' Computes bill-of-materials instruction values for windows as strings. One path runs a chain of
' arithmetic adjustments on panel widths; the other looks up a code and may replace or extend it.
' Each method threads a single result string rc through rule blocks and helpers, and each helper
' takes rc by value and returns the new rc, so callers must assign the result back. Custom
' conditions are evaluated lazily through CustomCondition and cached on the per-window properties
' object in paired CF_ and CFNotSet_ fields, so a condition cached in one method is reused by the
' helpers it calls. Each rule block that assigns rc itself also writes a history entry carrying
' its rule number and the resulting rc.
Partial Public Class GeneratedScript_BillOfMaterials
Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

   ''' <summary>
   ''' Starts from the Unit assembly's Panel2Width and subtracts fixed allowances chosen by cached
   ''' custom conditions. It then hands rc on to GetWindowInstructionValue_Case514_R73837 when one
   ''' of two condition pairs holds. The incoming rc is never used because Panel2Width overwrites it
   ''' before any rule runs. Example: Panel2Width "30" with only A11I520Cac true gives 30 - 0.9375 =
   ''' 29.0625.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case514_R57702(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV514, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim ruleValue As String = String.Empty
      ' Scratch numbers that FormatAsSingle fills when a string parses. They are reused by every
      ' block, so each block parses again before reading them.
      Dim myGlobalValue As Single = 0.0F
      Dim myRuleValue As Single = 0.0F
      Dim conditionMet As Boolean
      If (True) Then
         ' Panel2Width becomes the running value that every later adjustment here and in R73837
         ' works on.
         ruleValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel2Width")
         rc = ruleValue
         AddHistoryLogEntryVirtualFunctionRule(73830, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GLOBALVALUE, BomHistoryTargets.RULE, "Get Other Assembly Instruction Value", "Unit", "Panel2Width")
      End If

      ' Lazy cache: CustomCondition runs at most once per winProps instance for this key, and
      ' clearing CFNotSet_ marks CF_ as holding a real result. Every read of a CF_ field below is
      ' preceded by the same guard for that reason.
      If (winProps.CFNotSet_A11I520Cac) Then
         winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I520Cac = False
      End If

      If (winProps.CF_A11I520Cac) Then
         ruleValue = "0.9375"
         ' The subtraction only happens when both rc and the rule value parse. If rc parses but
         ' the rule value does not, rc is replaced by the rule value. If rc does not parse and is
         ' empty, it becomes the m_sError text formatted with this rule's number and verb. A
         ' non-empty, non-numeric rc passes through unchanged.
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               ' The result goes back to text so the next block can parse it again; each step is
               ' rounded to Single precision.
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73833", "subtract from")
         End If
         ' The history entry is written whether or not the arithmetic succeeded, so it records the
         ' final rc for this rule, error text included.
         AddHistoryLogEntryStandardValueRule(73833, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "0.9375")
      End If

      If (winProps.CFNotSet_A11I520Csa) Then
         winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I520Csa = False
      End If

      ' conditionMet is built as a chain of OR branches: Csa, or Cf without Csl, or Csl with the
      ' left hinge, or Csl with the right hinge. Each later branch runs only while the earlier
      ' ones are false, so conditions in skipped branches are neither evaluated nor cached.
      conditionMet = winProps.CF_A11I520Csa
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I520Cf) Then
            winProps.CF_A11I520Cf = CustomCondition("A11I520Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cf = False
         End If
         conditionMet = winProps.CF_A11I520Cf
         If (conditionMet) Then
            If (winProps.CFNotSet_A11I520Csl) Then
               winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_A11I520Csl = False
            End If
            conditionMet = Not winProps.CF_A11I520Csl
         End If
      End If

      ' Reached only when Csa is false and the Cf branch failed. The Csl guard repeats here
      ' because that branch never evaluates Csl when Cf is false.
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I520Csl) Then
            winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csl = False
         End If
         conditionMet = winProps.CF_A11I520Csl
         If (conditionMet) Then
            If (winProps.CFNotSet_IsHingedOnLeftSL) Then
               winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            conditionMet = winProps.CF_IsHingedOnLeftSL
         End If
      End If

      ' Reaching this branch means the previous one ran and cached Csl, so only the right-hinge
      ' condition can still be unevaluated.
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I520Csl) Then
            winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csl = False
         End If
         conditionMet = winProps.CF_A11I520Csl
         If (conditionMet) Then
            If (winProps.CFNotSet_IsHingedOnRightSL) Then
               winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            conditionMet = winProps.CF_IsHingedOnRightSL
         End If
      End If

      ' Subtracts 1.125 when any OR branch above holds. Example: 29.0625 - 1.125 = 27.9375.
      If (conditionMet) Then
         ruleValue = "1.125"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73834", "subtract from")
         End If
         AddHistoryLogEntryStandardValueRule(73834, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "1.125")
      End If

      ' Evaluated again outside the chain because a true Csa skips every branch that would have
      ' cached Csl.
      If (winProps.CFNotSet_A11I520Csl) Then
         winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I520Csl = False
      End If

      ' Second rule: Csl true with neither hinge side set. It is not exclusive with the 1.125
      ' rule, because Csa alone can satisfy that rule while Csl also holds, and then both
      ' deductions apply.
      conditionMet = winProps.CF_A11I520Csl
      If (conditionMet) Then
         If (winProps.CFNotSet_IsHingedOnLeftSL) Then
            winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingedOnLeftSL = False
         End If
         conditionMet = Not winProps.CF_IsHingedOnLeftSL
      End If

      ' Runs only when Csl held and the left hinge is false, so IsHingedOnRightSL is evaluated
      ' only in that case.
      If (conditionMet) Then
         If (winProps.CFNotSet_IsHingedOnRightSL) Then
            winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingedOnRightSL = False
         End If
         conditionMet = Not winProps.CF_IsHingedOnRightSL
      End If

      If (conditionMet) Then
         ' Example: 29.0625 - 1.25 = 27.8125.
         ruleValue = "1.25"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73835", "subtract from")
         End If
         AddHistoryLogEntryStandardValueRule(73835, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "1.25")
      End If

      ' oRule is given this rule's number before CSRuleVariableValue reads the mulling answer
      ' through it. The same oRule object is shared with the caller and the helper.
      oRule.SetMainProperties(73842, 0, 514, 0, 0, 0)
      conditionMet = (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV2_UnitType_MullingConstructionMethodAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous")
      If (conditionMet) Then
         If (winProps.CFNotSet_A13I510Cclp) Then
            winProps.CF_A13I510Cclp = CustomCondition("A13I510Cclp", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A13I510Cclp = False
         End If
         conditionMet = winProps.CF_A13I510Cclp
      End If

      ' Double-Jamb Continuous mulling together with A13I510Cclp subtracts a further 0.125.
      If (conditionMet) Then
         ruleValue = "0.125"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73842", "subtract from")
         End If
         ' Logged with the same rule number passed to SetMainProperties for this block.
         AddHistoryLogEntryStandardValueRule(73842, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "0.125")
      End If

      If (winProps.CFNotSet_A11I482Cas) Then
         winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I482Cas = False
      End If

      ' Decides whether the continuation in R73837 applies: (A11I482Cas and A11I517C3) or
      ' (A11I517C4 and A11I483Cas). When neither pair holds, rc is returned with only the
      ' Panel2Width adjustments.
      conditionMet = winProps.CF_A11I482Cas
      If (conditionMet) Then
         If (winProps.CFNotSet_A11I517C3) Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
         End If
         conditionMet = winProps.CF_A11I517C3
      End If

      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I517C4) Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
         End If
         ' Second pair, tried only when the first pair failed.
         conditionMet = winProps.CF_A11I517C4
         If (conditionMet) Then
            If (winProps.CFNotSet_A11I483Cas) Then
               winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_A11I483Cas = False
            End If
            conditionMet = winProps.CF_A11I483Cas
         End If
      End If

      If (conditionMet) Then
         ' The helper receives the current rc and the same winProps, so the hinge-side conditions
         ' cached here are reused there. Its return value replaces rc.
         rc = GetWindowInstructionValue_Case514_R73837(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      Return rc
   End Function

   ''' <summary>
   ''' Extends the running value by adding 1.375 and the Unit assembly's Panel3Width to rc. It then
   ''' applies the same deduction pattern as R57702, driven by the A11I521 conditions. The
   ''' hinge-side conditions are shared with R57702 through winProps, so values cached there are not
   ''' evaluated again. Example: "27.9375" + 1.375 = 29.3125, plus Panel3Width "30" gives 59.3125,
   ''' and A11I521Cac then takes it to 58.375.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case514_R73837(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV514, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim ruleValue As String = String.Empty
      Dim myGlobalValue As Single = 0.0F
      Dim myRuleValue As Single = 0.0F
      Dim conditionMet As Boolean
      ' The block always runs. Its two additions happen in this order, and each is logged
      ' separately.
      If (True) Then
         ruleValue = "1.375"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue += myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            ' Error text only replaces an empty rc; it carries this rule's number and the "add to"
            ' verb.
            rc = String.Format(m_sError, "73838", "add to")
         End If
         AddHistoryLogEntryStandardValueRule(73838, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCREASE, BomHistoryTargets.RULE, "1.375")
         ' Panel3Width is fetched into ruleValue rather than rc so that it is added to the running
         ' value. If rc parses but Panel3Width does not, rc becomes the Panel3Width text itself.
         ruleValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue += myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73836", "add to")
         End If
         ' Unlike the fixed-value rules, this entry records the source lookup ("Unit",
         ' "Panel3Width") instead of a literal.
         AddHistoryLogEntryVirtualFunctionRule(73836, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCREASE, BomHistoryTargets.RULE, "Get Other Assembly Instruction Value", "Unit", "Panel3Width")
      End If

      If (winProps.CFNotSet_A11I521Cac) Then
         winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I521Cac = False
      End If

      ' Same 0.9375 deduction as in R57702, but keyed on A11I521Cac.
      If (winProps.CF_A11I521Cac) Then
         ruleValue = "0.9375"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73839", "subtract from")
         End If
         AddHistoryLogEntryStandardValueRule(73839, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "0.9375")
      End If

      If (winProps.CFNotSet_A11I521Csa) Then
         winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I521Csa = False
      End If

      ' Same OR chain as in R57702 with the A11I521 conditions: Csa, or Cf without Csl, or Csl
      ' with either hinge side.
      conditionMet = winProps.CF_A11I521Csa
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I521Cf) Then
            winProps.CF_A11I521Cf = CustomCondition("A11I521Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cf = False
         End If
         conditionMet = winProps.CF_A11I521Cf
         If (conditionMet) Then
            If (winProps.CFNotSet_A11I521Csl) Then
               winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_A11I521Csl = False
            End If
            conditionMet = Not winProps.CF_A11I521Csl
         End If
      End If

      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I521Csl) Then
            winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csl = False
         End If
         conditionMet = winProps.CF_A11I521Csl
         If (conditionMet) Then
            If (winProps.CFNotSet_IsHingedOnLeftSL) Then
               winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            conditionMet = winProps.CF_IsHingedOnLeftSL
         End If
      End If

      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I521Csl) Then
            winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csl = False
         End If
         conditionMet = winProps.CF_A11I521Csl
         If (conditionMet) Then
            If (winProps.CFNotSet_IsHingedOnRightSL) Then
               winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            conditionMet = winProps.CF_IsHingedOnRightSL
         End If
      End If

      If (conditionMet) Then
         ruleValue = "1.125"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73840", "subtract from")
         End If
         AddHistoryLogEntryStandardValueRule(73840, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "1.125")
      End If

      ' Evaluated again here because a true Csa skips every branch above that would have cached
      ' Csl.
      If (winProps.CFNotSet_A11I521Csl) Then
         winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_A11I521Csl = False
      End If

      ' Csl with neither hinge side subtracts 1.25. As in R57702, this can apply together with the
      ' 1.125 rule.
      conditionMet = winProps.CF_A11I521Csl
      If (conditionMet) Then
         If (winProps.CFNotSet_IsHingedOnLeftSL) Then
            winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingedOnLeftSL = False
         End If
         conditionMet = Not winProps.CF_IsHingedOnLeftSL
      End If

      If (conditionMet) Then
         If (winProps.CFNotSet_IsHingedOnRightSL) Then
            winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingedOnRightSL = False
         End If
         conditionMet = Not winProps.CF_IsHingedOnRightSL
      End If

      If (conditionMet) Then
         ruleValue = "1.25"
         If (FormatAsSingle(rc, myGlobalValue)) Then
            If (FormatAsSingle(ruleValue, myRuleValue)) Then
               myGlobalValue -= myRuleValue
               rc = SingleToString(myGlobalValue)
            Else
               rc = ruleValue
            End If
         ElseIf (rc.Length = 0) Then
            rc = String.Format(m_sError, "73841", "subtract from")
         End If
         AddHistoryLogEntryStandardValueRule(73841, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DECREASE, BomHistoryTargets.RULE, "1.25")
      End If

      Return rc
   End Function

   ''' <summary>
   ''' Computes the value for case 510. It builds the BOMRule, the WindowInfo_WNAIV510 properties
   ''' and the attributes, then takes a code from the Frame Stopper Types lookup and may override it
   ''' with "CLP". Finally it lets R65947 and then R65948 modify the result, in that order. The
   ''' properties and attributes objects are created per call and passed to both helpers, which
   ''' share its cached conditions.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case510(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As WeltaRia.AWindow = SourceWindow
      Dim assemVWrap As WeltaRia.MIREVELWrapping = Nothing
      Dim assemApp As WeltaRia.AGrilleApp = Nothing
      Dim oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
      assemVWrap = oWindow.ParentWrapping
      assemApp = oWindow.Grilleapp
      ' oRule is configured once here and reused by every rule below and in the helpers; later
      ' rules only change its main and lookup properties.
      oRule = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule() ' create a BOMRule object
      oRule.Window = oWindow
      oRule.Wrapping = assemVWrap
      oRule.GrilleApp = assemApp
      Dim ruleValue As String = String.Empty
      Dim instp As String = ""
      Dim conditionMet As Boolean
      Dim propsWNAIV510 As New WindowInfo_WNAIV510(oWindow)
      Dim oAttributes As New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      oRule.SetMainProperties(33247, 0, 510, 0, 0, 0)
      If (True) Then
         oRule.SetLookupProperties(170, 202, "Frame Stopper Types")
         ' The moulding answer serves as the lookup key. The lookup's attribute "202" becomes the
         ' initial rc, which later rules may replace or extend.
         instp = CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Frame, "Frame", "PVC Multipurpose moulding"))
         ruleValue = DataAccess.LookupAttribute(instp, String.Empty, String.Empty, "202")
         rc = ruleValue
         AddHistoryLogEntryLookupTableRule(33247, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.RULE, "Frame Stopper Types")
      End If

      oRule.SetMainProperties(66150, 0, 510, 0, 0, 0)
      ' Overrides the looked-up code with "CLP" for PVC exterior frames with no door stopper.
      ' AndAlso means the moulding answer is only read when the material comparison succeeds.
      If ((CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV3_Frame_ExteriorFrameMaterialAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "Exterior Frame Material")) = "PVC") AndAlso (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")) Then
         ruleValue = "CLP"
         rc = ruleValue
         AddHistoryLogEntryStandardValueRule(66150, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.RULE, "CLP")
      End If

      oRule.SetMainProperties(65947, 0, 0, 0, 0, 0)
      ' Only the two listed moulding answers send rc to R65947, which may append "-FX". The answer
      ' is read a second time only when the first comparison fails.
      If ((CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding") OrElse (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")) Then
         rc = GetWindowInstructionValue_Case510_R65947(AssemblyID, InstructionID, rc, oRule, propsWNAIV510, oAttributes)
      End If

      oRule.SetMainProperties(65948, 0, 0, 0, 0, 0)
      ' Three OR branches, each requiring a non-Wood exterior frame plus one of A11I481Cas,
      ' A11I482Cas or A11I483Cas. The material is read again in each branch. A Wood frame leaves
      ' conditionMet false, so none of those three conditions is evaluated.
      conditionMet = (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV3_Frame_ExteriorFrameMaterialAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "Exterior Frame Material")) <> "Wood")
      If (conditionMet) Then
         If (propsWNAIV510.CFNotSet_A11I481Cas) Then
            propsWNAIV510.CF_A11I481Cas = CustomCondition("A11I481Cas", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            propsWNAIV510.CFNotSet_A11I481Cas = False
         End If
         conditionMet = propsWNAIV510.CF_A11I481Cas
      End If

      If (Not conditionMet) Then
         conditionMet = (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV3_Frame_ExteriorFrameMaterialAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "Exterior Frame Material")) <> "Wood")
         If (conditionMet) Then
            If (propsWNAIV510.CFNotSet_A11I482Cas) Then
               propsWNAIV510.CF_A11I482Cas = CustomCondition("A11I482Cas", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               propsWNAIV510.CFNotSet_A11I482Cas = False
            End If
            conditionMet = propsWNAIV510.CF_A11I482Cas
         End If
      End If

      If (Not conditionMet) Then
         conditionMet = (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, propsWNAIV510.QV3_Frame_ExteriorFrameMaterialAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "Exterior Frame Material")) <> "Wood")
         If (conditionMet) Then
            If (propsWNAIV510.CFNotSet_A11I483Cas) Then
               propsWNAIV510.CF_A11I483Cas = CustomCondition("A11I483Cas", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               propsWNAIV510.CFNotSet_A11I483Cas = False
            End If
            conditionMet = propsWNAIV510.CF_A11I483Cas
         End If
      End If

      If (conditionMet) Then
         ' R65948 receives rc after the lookup, the CLP override and any "-FX" suffix have been
         ' applied.
         rc = GetWindowInstructionValue_Case510_R65948(AssemblyID, InstructionID, rc, oRule, propsWNAIV510, oAttributes)
      End If

      Return rc
   End Function

   ''' <summary>
   ''' Appends "-FX" to rc when any of three condition groups holds, and leaves rc untouched
   ''' otherwise. Example: rc "X" becomes "X-FX", and an empty rc becomes "-FX".
   ''' </summary>
   Private Function GetWindowInstructionValue_Case510_R65947(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV510, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim ruleValue As String = String.Empty
      oRule.SetMainProperties(65946, 0, 510, 0, 0, 0)
      ' First group: a negative DV4_DoorCallWidthValue and a "Cut Slab" custom slab answer, then
      ' A11I520Cdr and A11I520Cfx in turn. AndAlso skips reading the slab answer when the width is
      ' zero or positive.
      Dim conditionMet As Boolean = (winProps.DV4_DoorCallWidthValue < 0.0F) AndAlso (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab")
      If (conditionMet) Then
         If (winProps.CFNotSet_A11I520Cdr) Then
            winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cdr = False
         End If
         conditionMet = winProps.CF_A11I520Cdr
      End If

      If (conditionMet) Then
         If (winProps.CFNotSet_A11I520Cfx) Then
            winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfx = False
         End If
         conditionMet = winProps.CF_A11I520Cfx
      End If

      ' Second group, tried only if the first failed. A11I520Csl, HasCustomRightSidelite,
      ' IsSideliteCutSlab and A11I520Cfx must all hold. Each check runs only while conditionMet is
      ' still true, so conditions after a false one stay unevaluated.
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I520Csl) Then
            winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csl = False
         End If
         conditionMet = winProps.CF_A11I520Csl
         If (conditionMet) Then
            If (winProps.CFNotSet_HasCustomRightSidelite) Then
               winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_HasCustomRightSidelite = False
            End If
            conditionMet = winProps.CF_HasCustomRightSidelite
         End If

         If (conditionMet) Then
            If (winProps.CFNotSet_IsSideliteCutSlab) Then
               winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_IsSideliteCutSlab = False
            End If
            conditionMet = winProps.CF_IsSideliteCutSlab
         End If

         If (conditionMet) Then
            ' A11I520Cfx may already be cached from the first group, in which case this guard
            ' skips CustomCondition.
            If (winProps.CFNotSet_A11I520Cfx) Then
               winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
               winProps.CFNotSet_A11I520Cfx = False
            End If
            conditionMet = winProps.CF_A11I520Cfx
         End If
      End If

      ' Last resort: A11I520Cfd alone is enough.
      If (Not conditionMet) Then
         If (winProps.CFNotSet_A11I520Cfd) Then
            winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfd = False
         End If
         conditionMet = winProps.CF_A11I520Cfd
      End If

      If (conditionMet) Then
         ruleValue = "-FX"
         ' &= concatenates, so rc keeps its current code and gains the suffix; the history action
         ' is EXPAND rather than an arithmetic change.
         rc &= ruleValue
         AddHistoryLogEntryStandardValueRule(65946, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EXPAND, BomHistoryTargets.RULE, "-FX")
      End If

      Return rc
   End Function

   ''' <summary>
   ''' Routes rc through follow-up helpers depending on the moulding answer. "No Door Stopper" or
   ''' "No Multipurpose Moulding" goes to R80746, and the two PVC moulding answers go to R80744.
   ''' Both tests always run. Each helper whose test holds returns the new rc, and rc is returned
   ''' unchanged when neither holds.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case510_R65948(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV510, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      oRule.SetMainProperties(80746, 0, 0, 0, 0, 0)
      If ((CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper") OrElse (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")) Then
         rc = GetWindowInstructionValue_Case510_R80746(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      ' SetMainProperties is called again with the next rule number before the second group of
      ' reads.
      oRule.SetMainProperties(80744, 0, 0, 0, 0, 0)
      If ((CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding") OrElse (CSRuleVariableValue(oRule, New WeltaRia.PKLibrary.RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", WeltaRia.PKLibrary.RuleVariableTypes.Quiklist, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, WeltaRia.PKLibrary.RuleSections.Unit, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")) Then
         rc = GetWindowInstructionValue_Case510_R80744(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      Return rc
   End Function
End Class
