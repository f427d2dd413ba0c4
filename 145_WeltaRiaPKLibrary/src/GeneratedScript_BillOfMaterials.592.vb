' Two rule methods build the text value of a bill-of-materials part instruction for case 417. Each
' method takes the running string rc, appends fragments when its conditions hold, and returns the
' new string. After each change, a history entry records the rule number, the resulting rc and the
' fragment. R56153 runs the longer sequence: it starts from the S5 result, calls further case-417
' rule methods chosen by AssemblyID, and threads rc through each call, so the order of the steps
' sets the order of the text. The CF_IsGlassMouldingShaped result is cached on winProps, so its
' value is shared by every step and every call that uses the same winProps object.
Imports System.Reflection
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ConstantsInterface
Imports WeltaRia.ClassLibrary

''' <summary>
''' Generated Script - Bill of Materials
''' </summary>
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Rule 68889
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R68889(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValPart As String = String.Empty

        ' Before evaluating its condition, each rule block passes its rule number to oRule through
        ' SetMainProperties. The same number is then given to the history entry for that block.
        oRule.SetMainProperties(68888, 0, 0, 0, 417, 0)
        ' The condition holds when the slab material is anything other than Fiberglass, or when it
        ' is Fiberglass with a Smooth texture. Its complement, Fiberglass with a non-Smooth
        ' texture, is exactly the test in the second block. As long as the answers read the same
        ' on each call, exactly one of the two suffixes is appended.
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV31_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass")) OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV31_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) = "Smooth") Then
            ' The doubled quote inside the literal produces a single inch-mark character in the
            ' text.
            sValPart = " W/ SMOOTH GLASS MOULDINGS for 3/4"" THERMO"
            rc &= sValPart
            ' The log is written after the concatenation, so the entry holds the accumulated rc as
            ' well as the fragment that was added.
            AddHistoryLogEntryStandardValueRule(68888, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " W/ SMOOTH GLASS MOULDINGS for 3/4"" THERMO")
        End If

        oRule.SetMainProperties(68890, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV31_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) <> "Smooth" Then
            sValPart = " W/ WOODGRAIN GLASS MOULDINGS FOR 3/4"" THERMO"
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(68890, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " W/ WOODGRAIN GLASS MOULDINGS FOR 3/4"" THERMO")
        End If

        ' The result is the incoming rc with one moulding suffix added.
        Return rc

    End Function

    ''' <summary>
    ''' Rule 56153
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56153(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValPart As String = String.Empty
        ' bExecute is reused as the gate for every step. Each step resets it before testing its
        ' own condition.
        Dim bExecute As Boolean

        bExecute = True
        ' S5 runs unconditionally and supplies the base text that all later fragments follow.
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_S5(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        ' The chained equality tests amount to a set-membership check: AssemblyID 71, 70, 69, 68
        ' or 60 selects R66696.
        bExecute = (AssemblyID = 71)
        If Not bExecute Then bExecute = (AssemblyID = 70)
        If Not bExecute Then bExecute = (AssemblyID = 69)
        If Not bExecute Then bExecute = (AssemblyID = 68)
        If Not bExecute Then bExecute = (AssemblyID = 60)
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_R66696(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        ' The sets 111–115 here, 116–120 below and 60/68–71 above do not overlap, so at most one
        ' of R66696, R66700 and R66707 runs.
        bExecute = (AssemblyID = 111)
        If Not bExecute Then bExecute = (AssemblyID = 112)
        If Not bExecute Then bExecute = (AssemblyID = 113)
        If Not bExecute Then bExecute = (AssemblyID = 114)
        If Not bExecute Then bExecute = (AssemblyID = 115)
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_R66700(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        bExecute = (AssemblyID = 116)
        If Not bExecute Then bExecute = (AssemblyID = 117)
        If Not bExecute Then bExecute = (AssemblyID = 118)
        If Not bExecute Then bExecute = (AssemblyID = 119)
        If Not bExecute Then bExecute = (AssemblyID = 120)
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_R66707(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        bExecute = True
        If bExecute Then
            ' Chr(34) is a double-quote character followed here by two spaces. The logged literal
            ' """  " in the next call is the same string.
            sValPart = Chr(34) & "  "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(49399, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, """  ")
        End If

        ' CustomCondition is evaluated only while the NotSet flag is still true. The flag is then
        ' cleared, so later checks in this method and in later calls with the same winProps reuse
        ' the cached result.
        If winProps.CFNotSet_IsGlassMouldingShaped Then
            winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsGlassMouldingShaped = False
        End If
        bExecute = (winProps.CF_IsGlassMouldingShaped = True)
        If bExecute Then
            ' When the moulding is shaped, the Glass Shape instruction value of the current
            ' assembly is appended directly after the quote and spaces.
            sValPart = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Shape")
            rc &= sValPart
            AddHistoryLogEntryVirtualFunctionRule(49398, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Shape")
        End If

        ' Facing counts as Left when either the enum value or the text answer says so. The Right
        ' check below is a separate, independent test.
        bExecute = (wsProps.DV33_FacingValue = SetSashFacing.Left)
        If Not bExecute Then bExecute = (wsProps.DV34_FacingAnswer = "Left")
        If bExecute Then
            sValPart = " FACING LEFT"
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(73401, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " FACING LEFT")
        End If

        bExecute = (wsProps.DV33_FacingValue = SetSashFacing.Right)
        If Not bExecute Then bExecute = (wsProps.DV34_FacingAnswer = "Right")
        If bExecute Then
            sValPart = " FACING RIGHT"
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(73402, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " FACING RIGHT")
        End If

        bExecute = True
        If bExecute Then
            ' A single space is always added as a separator before the moulding descriptors.
            sValPart = " "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(68353, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " ")
        End If

        oRule.SetMainProperties(49401, 0, 0, 216, 417, 0)
        ' The aluminum-exterior prefix is added when either the door panel or the sidelite panel
        ' has this moulding.
        If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV36_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV36_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext" Then
            sValPart = "Aluminum Exterior "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(49401, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, "Aluminum Exterior ")
        End If

        oRule.SetMainProperties(65070, 0, 0, 216, 417, 0)
        ' "Model " is added for both Craftsman door answers, but only the door answer is tested
        ' here, not the sidelite answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Craftsman Flat" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)" Then
            sValPart = "Model "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(65070, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, "Model ")
        End If

        oRule.SetMainProperties(65071, 0, 0, 216, 417, 0)
        ' For Craftsman Flat, the moulding code follows "Model ". For example, a door answer of
        ' Craftsman Flat gives "Model " + code + " Flat ". Craftsman Flushmount on the door gives
        ' "Model  Craftsman Flushmount ", and Flushmount on the sidelite alone adds no "Model ".
        If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Craftsman Flat" Then
            sValPart = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Code")
            rc &= sValPart
            AddHistoryLogEntryVirtualFunctionRule(65071, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Code")
        End If

        oRule.SetMainProperties(65068, 0, 0, 216, 417, 0)
        ' Unlike the "Model " test, this check also accepts the sidelite answer.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV36_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV36_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)") Then
            sValPart = " Craftsman Flushmount "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(65068, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " Craftsman Flushmount ")
        End If

        oRule.SetMainProperties(65069, 0, 0, 216, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Craftsman Flat" Then
            sValPart = " Flat "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(65069, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " Flat ")
        End If

        oRule.SetMainProperties(60576, 0, 0, 216, 417, 0)
        ' Either the door or the sidelite answer can trigger this fragment. If it matches, it is
        ' placed before the fixed "Glass Moulding" text.
        If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV36_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV36_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding" Then
            sValPart = " NOVAPVC PRÉFINISSABLE (GRAIN DE BOIS) "
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(60576, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " NOVAPVC PRÉFINISSABLE (GRAIN DE BOIS) ")
        End If

        bExecute = True
        If bExecute Then
            ' "Glass Moulding" is always appended. For example, with AssemblyID 20, facing Left,
            ' no shape, and a door answer of Craftsman Flat, rc becomes S5 text + quote and two
            ' spaces + " FACING LEFT " + "Model " + code + " Flat Glass Moulding", and R66686 then
            ' continues from there.
            sValPart = "Glass Moulding"
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(49402, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, "Glass Moulding")
        End If
        ' By this point the flag has already been cleared above, so this reads the cached shape
        ' result rather than evaluating the condition again.
        If winProps.CFNotSet_IsGlassMouldingShaped Then
            winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsGlassMouldingShaped = False
        End If
        bExecute = (winProps.CF_IsGlassMouldingShaped = True)
        If bExecute Then
            ' " Kit" uses the same shape result that decided whether Glass Shape was appended
            ' earlier.
            sValPart = " Kit"
            rc &= sValPart
            AddHistoryLogEntryStandardValueRule(49403, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenated, BomHistoryTargets.Value, " Kit")
        End If

        ' AssemblyID 20, 42, 43, 44, 66 or 168 passes the current rc to R66686.
        bExecute = (AssemblyID = 20)
        If Not bExecute Then bExecute = (AssemblyID = 42)
        If Not bExecute Then bExecute = (AssemblyID = 43)
        If Not bExecute Then bExecute = (AssemblyID = 44)
        If Not bExecute Then bExecute = (AssemblyID = 66)
        If Not bExecute Then bExecute = (AssemblyID = 168)
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_R66686(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        ' This set covers 55–59 and every AssemblyID from the three earlier groups. For example,
        ' AssemblyID 71 runs R66696 near the start and R66685 here.
        bExecute = (AssemblyID = 55)
        If Not bExecute Then bExecute = (AssemblyID = 56)
        If Not bExecute Then bExecute = (AssemblyID = 57)
        If Not bExecute Then bExecute = (AssemblyID = 58)
        If Not bExecute Then bExecute = (AssemblyID = 59)
        If Not bExecute Then bExecute = (AssemblyID = 71)
        If Not bExecute Then bExecute = (AssemblyID = 70)
        If Not bExecute Then bExecute = (AssemblyID = 69)
        If Not bExecute Then bExecute = (AssemblyID = 68)
        If Not bExecute Then bExecute = (AssemblyID = 60)
        If Not bExecute Then bExecute = (AssemblyID = 111)
        If Not bExecute Then bExecute = (AssemblyID = 112)
        If Not bExecute Then bExecute = (AssemblyID = 113)
        If Not bExecute Then bExecute = (AssemblyID = 114)
        If Not bExecute Then bExecute = (AssemblyID = 115)
        If Not bExecute Then bExecute = (AssemblyID = 116)
        If Not bExecute Then bExecute = (AssemblyID = 117)
        If Not bExecute Then bExecute = (AssemblyID = 118)
        If Not bExecute Then bExecute = (AssemblyID = 119)
        If Not bExecute Then bExecute = (AssemblyID = 120)
        If bExecute Then rc = GetWindowPartInstructionValue_Case417_R66685(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        ' Rule 88181 is set with an extra value of 120 in the second argument, where the earlier
        ' blocks pass 0.
        oRule.SetMainProperties(88181, 120, 0, 216, 417, 0)
        ' For the Atrium series, the sidelite moulding answer decides this step. For every other
        ' product type, the door moulding answer decides it.
        bExecute = ((winProps.iPType = ProductTypes.AtriumSeries) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV36_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV36_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int"))
        If Not bExecute Then bExecute = ((winProps.iPType <> ProductTypes.AtriumSeries) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int"))
        If bExecute Then
            sValPart = CustomBOMValue("GetContemporaryMouldingPurchDesc", New CustomBOMValueParam(oAttributes))
            ' Plain assignment replaces rc completely, discarding everything built so far,
            ' including the output of the called rule methods. The history entry uses Replaced to
            ' match.
            rc = sValPart
            AddHistoryLogEntryCustomFunctionRule(88181, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "GetContemporaryMouldingPurchDesc")
        End If

        ' The caller receives either the concatenated description or, when rule 88181 applied, the
        ' value from GetContemporaryMouldingPurchDesc alone.
        Return rc

    End Function

End Class
