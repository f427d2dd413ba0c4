' Builds one bill-of-materials description string from a fixed sequence of rules. Each rule is
' gated by questionnaire answers held on winProps, the assembly and part IDs,
' ShortDescriptionIDList membership and named custom conditions. A single function runs from top
' to bottom. A custom value seeds the text. Each later rule points oRule at its own rule number,
' evaluates its criteria into blnCriteriaMet and, if met, appends either a fixed fragment or a
' value read from another instruction of the current assembly, and every change to the text is
' logged with the rule number, the text so far and the fragment. Custom conditions are evaluated
' lazily and cached on winProps through paired CFNotSet_ and CF_ fields, so the order of the rules
' decides which one triggers the first evaluation of each condition.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Generated Script"


  ''' <summary>
  ''' Returns the finished description. The incoming rc is replaced by the first rule's custom
  ''' value, and every later rule only appends to it, so the rules' order is also the order of the
  ''' fragments in the result.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case417_S4(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV417, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPIV417, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNPIV417, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    ' Holds the fragment produced by the current rule before it is concatenated onto rc and passed
    ' to the history log.
    Dim strValue As String = String.Empty
    ' Starts as True, so the first block below runs unconditionally and rc is always seeded from
    ' the custom value before any fragment is appended.
    Dim blnCriteriaMet As Boolean = True

    If blnCriteriaMet Then
      ' Seeds the description from the named custom value, built from the same lookup attributes
      ' that the later custom conditions and cross-instruction lookups receive.
      strValue = CustomBOMValue("GetPTOSlabDescription", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
      rc = strValue
      ' Logged as SetValue rather than AppendValue because this step replaces rc instead of
      ' extending it; the custom-function variant records the function name instead of a literal
      ' fragment.
      AddHistoryLogEntryCustomFunctionRule(84563, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "GetPTOSlabDescription")
    End If

    ' Each rule first points oRule at its own rule number so that the CSRuleVariableValue calls
    ' that follow are evaluated in that rule's context; reusing a previous rule's setup would
    ' evaluate and report the variables under the wrong rule.
    oRule.SetMainProperties(49697, 0, 0, 79, 417, 0)
    ' The negation means any answer other than exactly "Yes", including an empty one, appends the
    ' no-bore fragment. This makes the rule the complement of the fire-rated rules below, so for a
    ' given answer the text gets either this fragment or one of those, never both.
    blnCriteriaMet = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Questions, "Unit Type", "Fire Rated Door")) = "Yes")
    If blnCriteriaMet Then
      strValue = " - NO BORE - "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(49697, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " - NO BORE - ")
    End If

    oRule.SetMainProperties(65542, 0, 0, 79, 417, 0)
    ' Latch-plate prep needs both a fire-rated door and a latch-plate answer. AndAlso skips the
    ' second lookup when the first comparison fails.
    blnCriteriaMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Questions, "Unit Type", "Fire Rated Door")) = "Yes"
    blnCriteriaMet = blnCriteriaMet AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_PrepSlabforLatchPlateAnswer", RuleVariableTypes.Text, winProps.QV4_Hardware_PrepSlabforLatchPlateAnswer, RuleSections.Questions, "Hardware", "Prep Slab for Latch Plate")) = "Yes"
    ' Fallback alternative: when the "Yes" test fails, the same fire-rated check is repeated with
    ' the latch-plate answer "Included", so the rule as a whole accepts either "Yes" or
    ' "Included".
    If Not blnCriteriaMet Then
      blnCriteriaMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Questions, "Unit Type", "Fire Rated Door")) = "Yes"
      blnCriteriaMet = blnCriteriaMet AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_PrepSlabforLatchPlateAnswer", RuleVariableTypes.Text, winProps.QV4_Hardware_PrepSlabforLatchPlateAnswer, RuleSections.Questions, "Hardware", "Prep Slab for Latch Plate")) = "Included"
    End If
    If blnCriteriaMet Then
      strValue = " - PREP FOR LATCH PLATE - "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(65542, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " - PREP FOR LATCH PLATE - ")
    End If

    oRule.SetMainProperties(59312, 0, 0, 79, 417, 0)
    ' The bored-handle rule requires a fire-rated door and then the custom condition ICAP215. The
    ' nested If means the custom condition is never evaluated for doors that are not fire rated.
    blnCriteriaMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Questions, "Unit Type", "Fire Rated Door")) = "Yes"
    If blnCriteriaMet Then
      ' Lazy cache: the condition is computed once, stored in CF_ICAP215 and its not-set flag
      ' cleared, so any later read of this field on the same winProps reuses the stored result
      ' instead of calling CustomCondition again.
      If winProps.CFNotSet_ICAP215 Then
        winProps.CF_ICAP215 = CustomCondition("ICAP215", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_ICAP215 = False
      End If
      blnCriteriaMet = winProps.CF_ICAP215
    End If
    ' When met, five pieces are appended in a fixed order. For example, if the lock bore, backset
    ' and bore height lookups return "A", "B" and "C", rc gains "-BORED HANDLE: A BACKSET: B@C".
    If blnCriteriaMet Then
      strValue = "-BORED HANDLE: "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59312, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "-BORED HANDLE: ")
      ' Each appended piece has its own rule number, so oRule is re-pointed before every step and
      ' each history entry can be traced to the piece it added.
      oRule.SetMainProperties(59313, 0, 0, 79, 417, 0)
      ' Reads the "Lock Bore" instruction value of the current assembly; whatever string comes
      ' back is appended as is, with no check for an empty result.
      strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Lock Bore")
      rc = rc & strValue
      ' Cross-instruction lookups are logged through the virtual-function variant, which records
      ' the lookup's display name and its two arguments instead of a literal fragment.
      AddHistoryLogEntryVirtualFunctionRule(59313, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Lock Bore"})
      oRule.SetMainProperties(59314, 0, 0, 79, 417, 0)
      strValue = " BACKSET: "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59314, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " BACKSET: ")
      oRule.SetMainProperties(59315, 0, 0, 79, 417, 0)
      strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Bore Backset")
      rc = rc & strValue
      AddHistoryLogEntryVirtualFunctionRule(59315, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Backset"})
      oRule.SetMainProperties(59316, 0, 0, 79, 417, 0)
      strValue = "@"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59316, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "@")
      oRule.SetMainProperties(59317, 0, 0, 79, 417, 0)
      strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Bore Height")
      rc = rc & strValue
      AddHistoryLogEntryVirtualFunctionRule(59317, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Height"})
    End If

    ' Same gating pattern as the bored-handle rule (fire-rated "Yes" and then a cached custom
    ' condition), this time using ICAP220.
    oRule.SetMainProperties(59318, 0, 0, 79, 417, 0)
    blnCriteriaMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Questions, "Unit Type", "Fire Rated Door")) = "Yes"
    If blnCriteriaMet Then
      If winProps.CFNotSet_ICAP220 Then
        winProps.CF_ICAP220 = CustomCondition("ICAP220", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_ICAP220 = False
      End If
      blnCriteriaMet = winProps.CF_ICAP220
    End If
    ' Appends the dead-bolt detail. For example, lookups returning "D" and "E" add " - DB: D @ E-"
    ' to rc.
    If blnCriteriaMet Then
      strValue = " - DB: "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59318, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " - DB: ")
      oRule.SetMainProperties(59319, 0, 0, 79, 417, 0)
      strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dead Bolt")
      rc = rc & strValue
      AddHistoryLogEntryVirtualFunctionRule(59319, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Dead Bolt"})
      oRule.SetMainProperties(59320, 0, 0, 79, 417, 0)
      strValue = " @ "
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59320, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " @ ")
      oRule.SetMainProperties(59321, 0, 0, 79, 417, 0)
      strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dead Bolt Offset")
      rc = rc & strValue
      AddHistoryLogEntryVirtualFunctionRule(59321, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Dead Bolt Offset"})
      ' The trailing "-" is part of the dead-bolt rule, so it appears only when that rule's
      ' criteria are met.
      oRule.SetMainProperties(59322, 0, 0, 79, 417, 0)
      strValue = "-"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(59322, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "-")
    End If

    ' This rule's properties differ from the neighbouring rules in the second argument; its
    ' criteria form an OR chain in which each alternative is tried only while blnCriteriaMet is
    ' still False.
    oRule.SetMainProperties(46197, 32, 0, 79, 417, 0)
    ' First alternative: short description 21 is absent and the edge-cap answer is exactly "No
    ' Edge Cap". The doubled quote in the literal is VB's escape for one quote character.
    blnCriteriaMet = Not ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Text, winProps.QV6_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Questions, "Door Panel", "Edge Cap and 18"" lock block")) = "No Edge Cap"
    If Not blnCriteriaMet Then
      ' Second alternative: short description 21 alone is enough, whatever the edge-cap answer.
      blnCriteriaMet = ShortDescriptionIDList.Contains(21)
    End If
    If Not blnCriteriaMet Then
      ' Remaining alternatives pair each assembly ID in 17, 30, 31 and 32 with custom condition
      ' AcI621Cf and then AcI621Csa. For example, with AssemblyID 30 and 21 absent, the 17
      ' branches fail on the ID, the first 30 branch evaluates AcI621Cf, and the next branch
      ' evaluates AcI621Csa only if AcI621Cf was False.
      blnCriteriaMet = AssemblyID = 17 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        ' Because the flag is shared by every rule below, whichever branch first reaches AcI621Cf
        ' pays for the evaluation; later branches and later rules only read the cached value.
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 17 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso Not ShortDescriptionIDList.Contains(21)
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    ' The leading space separates this fragment from whatever was appended before it.
    If blnCriteriaMet Then
      strValue = " NO EDGE CAP"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(46197, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " NO EDGE CAP")
    End If

    ' This rule and the two that follow test PartID = 79 explicitly in their criteria, alongside
    ' the assembly ID, and pass 0 as the fourth argument to SetMainProperties.
    oRule.SetMainProperties(65082, 0, 0, 0, 417, 0)
    ' Requires an assembly ID in 17, 30, 31 or 32, part 79, the exact hardware-type answer shown,
    ' and either cached custom condition. Each branch repeats the same answer comparison, so a
    ' mismatch fails all eight branches.
    blnCriteriaMet = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
    If blnCriteriaMet Then
      If winProps.CFNotSet_AcI621Cf Then
        winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI621Cf = False
      End If
      blnCriteriaMet = winProps.CF_AcI621Cf
    End If
    ' The alternatives alternate AcI621Cf and AcI621Csa for each assembly ID. Since only one ID
    ' can match, the net criterion is (ID in set) AndAlso part 79 AndAlso matching answer AndAlso
    ' (AcI621Cf OrElse AcI621Csa).
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Cf
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Text, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Questions, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = winProps.CF_AcI621Csa
      End If
    End If
    If blnCriteriaMet Then
      strValue = " -PREPPED FOR MULTIPOINT DUMMY HANDLE"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(65082, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, " -PREPPED FOR MULTIPOINT DUMMY HANDLE")
    End If

    ' Unlike the rules above, this one appends only when both custom conditions are False. That
    ' makes it the opposite of the multipoint rule: for the same assembly and part, at most one of
    ' the two conditions' outcomes leads here.
    oRule.SetMainProperties(46229, 0, 0, 0, 417, 0)
    ' Requires an assembly ID in 17, 30, 31 or 32, part 79, and the edge-cap answer exactly equal
    ' to the literal with the escaped inch mark.
    blnCriteriaMet = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Text, winProps.QV6_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Questions, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block"
    If blnCriteriaMet Then
      If winProps.CFNotSet_AcI621Cf Then
        winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI621Cf = False
      End If
      ' The negation turns a True custom condition into a rejection for this branch.
      blnCriteriaMet = Not winProps.CF_AcI621Cf
    End If
    ' Implements an AND: AcI621Csa is consulted only if every earlier test in this branch passed,
    ' and it too must be False.
    If blnCriteriaMet Then
      If winProps.CFNotSet_AcI621Csa Then
        winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI621Csa = False
      End If
      blnCriteriaMet = Not winProps.CF_AcI621Csa
    End If
    ' Later branches retry only the assembly ID. The custom-condition results are cached and
    ' shared, so a rejection caused by AcI621Cf or AcI621Csa for one ID would reject any other ID
    ' the same way.
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Text, winProps.QV6_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Questions, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Text, winProps.QV6_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Questions, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Text, winProps.QV6_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Questions, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    If blnCriteriaMet Then
      ' This fragment has no leading space, so it is joined directly to the preceding text; for
      ' example, rc "X" becomes "XWITH EDGE-CAP".
      strValue = "WITH EDGE-CAP"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(46229, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "WITH EDGE-CAP")
    End If

    ' Same structure as the edge-cap rule: assembly ID in 17, 30, 31 or 32, part 79, the exact
    ' door-closer answer, and both cached custom conditions False.
    oRule.SetMainProperties(46251, 0, 0, 0, 417, 0)
    ' The answer is compared with = against the literal exactly as written, so the stored
    ' questionnaire text must match it character for character for the rule to fire.
    blnCriteriaMet = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Text, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Questions, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer"
    If blnCriteriaMet Then
      If winProps.CFNotSet_AcI621Cf Then
        winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI621Cf = False
      End If
      blnCriteriaMet = Not winProps.CF_AcI621Cf
    End If
    If blnCriteriaMet Then
      If winProps.CFNotSet_AcI621Csa Then
        winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI621Csa = False
      End If
      blnCriteriaMet = Not winProps.CF_AcI621Csa
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Text, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Questions, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Text, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Questions, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    If Not blnCriteriaMet Then
      blnCriteriaMet = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Text, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Questions, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer"
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Cf Then
          winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Cf = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Cf
      End If
      If blnCriteriaMet Then
        If winProps.CFNotSet_AcI621Csa Then
          winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_AcI621Csa = False
        End If
        blnCriteriaMet = Not winProps.CF_AcI621Csa
      End If
    End If
    ' Appended last, so when it fires this fragment always ends the description.
    If blnCriteriaMet Then
      strValue = "- DOOR CLOSER"
      rc = rc & strValue
      AddHistoryLogEntryStandardValueRule(46251, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.Description, "- DOOR CLOSER")
    End If

    ' Returns the accumulated text: the seeded custom value followed by every fragment whose rule
    ' was met, in rule order.
    Return rc

  End Function

#End Region

End Class
