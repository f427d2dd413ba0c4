' Builds bill-of-materials instruction strings for window 798 and window 800 by testing glass-type
' answers, call height, series number and assembly-name conditions, then joining table-lookup
' results, current-instance values and fixed codes into one string.
' GetWindowInstructionValue_Case800 creates the rule, attribute and window-info objects and passes
' them, together with the growing rc string, to its _R helpers. Each helper returns the updated
' rc, and the caller keeps that value. R89999 uses the same pattern for window 798, dispatching to
' R90183 and R90182. A helper whose first step assigns a lookup to rc replaces the text built so
' far, while every other step appends to it. After each change to rc, a history-log entry records
' a rule id and the cumulative string, and the assembly-name custom conditions are cached in the
' window-info object through its CFNotSet flags.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    #Region "Window Instructions Methods"

#Region " ** WINDOW 798 GetWindowInstructionValue_Case798 Starts ** "
    ''' <summary>
    ''' Replaces rc with the table-lookup-497 value, then appends the GETCURRENTAINST773 value and
    ''' the fixed code MGLSEN6, so whatever the caller passed in rc is lost. For example, a lookup
    ''' of "A" and an instance of "B" give "ABMGLSEN6".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90187(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV798, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
' ValueRuleIsUsed starts True and is never changed in this function, so the block below always
' runs.
Dim ValueRuleIsUsed As Boolean = True
' Instruction begin id 90187: Simple Value - then - If Standard Value
' Block begin id 10273: Simple Value - then - If Standard Value
   If ValueRuleIsUsed = True then
' Block begin id 1076: Standard Value
   SubRC = CustomBOMValue("InstTableLookup497(634,635,773)", New CustomBOMValueParam(oAttributes))
    ' This is an assignment rather than a concatenation, which is why the incoming rc is dropped
    ' here.
    rc = SubRC
     ' This step is logged as GetValue because rc was replaced; the later steps log Concatenate
     ' with the cumulative string.
     AddHistoryLogEntryCustomFunctionRule(90188, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Instruction, "InstTableLookup497(634,635,773)")
        SubRC = CustomBOMValue("GETCURRENTAINST773", New CustomBOMValueParam(oAttributes))
    rc = rc + SubRC
     AddHistoryLogEntryCustomFunctionRule(90189, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "GETCURRENTAINST773")
        SubRC = "MGLSEN6"
    rc = rc + SubRC
     AddHistoryLogEntryStandardValueRule(90190, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "MGLSEN6")
' Block end id 1076: Standard Value
    End If
' Block end id 10273: Simple Value - then - If Standard Value
    Return rc
End Function

    ''' <summary>
    ''' Evaluates rule 90183 and then rule 90182, and each may call a helper that overwrites rc with
    ''' its own lookup result. When both rules fire, the string from rule 90182 is the one returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R89999(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV798, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
' Sets rule 90183 on oRule before the glass-type tests read rule variables through it.
oRule.SetMainProperties(90183, 0, 0, 0, 0, 0)
' Instruction begin id 90183: Simple Value - then - If Standard Value
' Block begin id 8965: Simple Value - then - If Standard Value
    bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon")
    ' Each nested If yields an Integer that converts to Boolean: a match gives 0 (False), a
    ' non-match gives 1 (True), and once bEP is False the outer If keeps it at 0. After four
    ' lines, bEP is true only when the exterior type is none of the four Low-E variants, so
    ' "Clear" passes and "LowE-PLUS" does not.
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS", 0, 1), 0)
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon", 0, 1), 0)
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Low-E/Argon", 0, 1), 0)
    ' A non-Low-E exterior type counts only when the assembly name also contains an exterior row.
    If bEP = True Then
        '20080912 New evaluation of Does Assembly Name contain Exterior row
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = True Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bEP = winProps.CF_DoesAssemblyNameContainExteriorRow
    End If
    ' The interior side is tested only when the exterior side failed, which makes the rule an OR
    ' of the two sides.
    If bEP = False Then
        ' Applies the same four-way exclusion to the interior glass type; the different order of
        ' the tests does not change the result.
        bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS")
        bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Low-E/Argon", 0, 1), 0)
        bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon", 0, 1), 0)
        bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon", 0, 1), 0)
        If bEP = True Then
            '20080912 New evaluation of Does Assembly Name contain Interior row
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = True Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bEP = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
    End If
    ' When rule 90183 fires, the helper rebuilds rc from lookup 496, the current instance and
    ' MGLSCL.
    If bEP = True Then
        rc = GetWindowInstructionValue_Case798_R90183(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    ' Rule 90182 is evaluated even when 90183 fired, and it reuses bEP from scratch.
    oRule.SetMainProperties(90182, 0, 0, 0, 0, 0)
    ' The exterior side of 90182 excludes only Clear, Grey and Bronze, so Low-E types pass here.
    ' For example, an exterior of "Clear" with an exterior row fires 90183. If the interior is
    ' also "Low-E/Argon" with an interior row, 90182 fires too, and its lookup-497 string replaces
    ' the 90183 result.
    bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Clear")
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Grey", 0, 1), 0)
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "Bronze", 0, 1), 0)
    If bEP = True Then
        '20080912 New evaluation of Does Assembly Name contain Exterior row
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = True Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' If the first rule already evaluated the exterior-row condition, its cached value is read
        ' here.
        bEP = winProps.CF_DoesAssemblyNameContainExteriorRow
    End If
    If bEP = False Then
        bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Clear")
        bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Grey", 0, 1), 0)
        bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "Bronze", 0, 1), 0)
        If bEP = True Then
            '20080912 New evaluation of Does Assembly Name contain Interior row
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = True Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bEP = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
    End If
    ' When rule 90182 fires, the helper rebuilds rc from lookup 497 and the current instance, then
    ' adds the Low-E suffixes.
    If bEP = True Then
        rc = GetWindowInstructionValue_Case798_R90182(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
End Function

    ''' <summary>
    ''' Replaces rc with the table-lookup-496 value, then appends the GETCURRENTAINST773 value and
    ''' the fixed code MGLSCL, logging each step under its own id.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90183(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV798, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
Dim ValueRuleIsUsed As Boolean = True
' Instruction begin id 90183: Simple Value - then - If Standard Value
' Block begin id 10272: Simple Value - then - If Standard Value
   If ValueRuleIsUsed = True then
' Block begin id 1073: Standard Value
   SubRC = CustomBOMValue("InstTableLookup496(634,635,773)", New CustomBOMValueParam(oAttributes))
    ' Assigning SubRC here discards any rc text passed in by the caller.
    rc = SubRC
     AddHistoryLogEntryCustomFunctionRule(67985, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Instruction, "InstTableLookup496(634,635,773)")
        SubRC = CustomBOMValue("GETCURRENTAINST773", New CustomBOMValueParam(oAttributes))
    rc = rc + SubRC
     AddHistoryLogEntryCustomFunctionRule(67988, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "GETCURRENTAINST773")
        SubRC = "MGLSCL"
    rc = rc + SubRC
     AddHistoryLogEntryStandardValueRule(89998, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "MGLSCL")
' Block end id 1073: Standard Value
    End If
' Block end id 10272: Simple Value - then - If Standard Value
    Return rc
End Function

    ''' <summary>
    ''' Builds rc from lookup 497 and the current instance, then appends up to two suffixes.
    ''' MGLSEN-Di89 is added when a side has LowE-PLUS glass and a matching row, and MGLSEN6 is
    ''' added when a side has non-LowE-PLUS glass and a matching row.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90182(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV798, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
Dim ValueRuleIsUsed As Boolean = True
' Instruction begin id 90182: Simple Value - then - If Standard Value
' Block begin id 10270: Simple Value - then - If Standard Value
   If ValueRuleIsUsed = True then
' Block begin id 1070: Standard Value
   SubRC = CustomBOMValue("InstTableLookup497(634,635,773)", New CustomBOMValueParam(oAttributes))
    rc = SubRC
     AddHistoryLogEntryCustomFunctionRule(90181, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Instruction, "InstTableLookup497(634,635,773)")
        SubRC = CustomBOMValue("GETCURRENTAINST773", New CustomBOMValueParam(oAttributes))
    rc = rc + SubRC
     AddHistoryLogEntryCustomFunctionRule(90184, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "GETCURRENTAINST773")
' Block end id 1070: Standard Value
    End If
' Block end id 10270: Simple Value - then - If Standard Value
    oRule.SetMainProperties(90001, 0, 798, 0, 0, 0)
    ' Selects MGLSEN-Di89 when the exterior is LowE-PLUS with an exterior row or, failing that,
    ' when the interior is LowE-PLUS with an interior row.
    bEP = CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS"
    If bEP = True Then
        '20080912 New evaluation of Does Assembly Name contain Exterior row
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = True Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bEP = winProps.CF_DoesAssemblyNameContainExteriorRow
    End If
    If bEP = False Then
        bEP = CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS"
        If bEP = True Then
            '20080912 New evaluation of Does Assembly Name contain Interior row
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = True Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bEP = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
    End If
    If bEP = True Then
        SubRC = "MGLSEN-Di89"
    rc = rc + SubRC
     AddHistoryLogEntryStandardValueRule(90001, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "MGLSEN-Di89")
    End If
    ' Rule 90191 is tested independently of 90001, so both suffixes can be appended. For example,
    ' an exterior of "LowE-PLUS" and an interior of "Clear", with both rows present, gives lookup
    ' + instance + "MGLSEN-Di89" + "MGLSEN6".
    oRule.SetMainProperties(90191, 0, 798, 0, 0, 0)
    ' This is a negated test: any exterior type other than LowE-PLUS goes on to the row check.
    bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS")
    If bEP = True Then
        '20080912 New evaluation of Does Assembly Name contain Exterior row
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = True Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bEP = winProps.CF_DoesAssemblyNameContainExteriorRow
    End If
    If bEP = False Then
        ' The interior side is checked only when the exterior side did not select MGLSEN6.
        bEP = Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV4_Glass_InteriorPanelGlassTypeAnswer, RuleSections.sGlass, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS")
        If bEP = True Then
            '20080912 New evaluation of Does Assembly Name contain Interior row
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = True Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bEP = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
    End If
    If bEP = True Then
        SubRC = "MGLSEN6"
    rc = rc + SubRC
     AddHistoryLogEntryStandardValueRule(90191, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "MGLSEN6")
    End If
    Return rc
End Function

    ''' <summary>
    ''' Appends "-23" only when DV5_CallHeightValue is exactly 81 and the glass-type answer is not
    ''' "Prime LowE"; otherwise rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R89729(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV798, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
oRule.SetMainProperties(89728, 0, 798, 0, 0, 0)
' Instruction begin id 89728: Simple Value - then - If Standard Value
' Block begin id 8957: Simple Value - then - If Standard Value
    bEP = winProps.DV5_CallHeightValue = 81
    ' A "Prime LowE" match gives 0, which converts to False; any other answer gives 1, which keeps
    ' the height result.
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE", 0, 1), 0)
    If bEP = True Then
        SubRC = "-23"
    rc = rc + SubRC
     AddHistoryLogEntryStandardValueRule(89728, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "-23")
    End If
    Return rc
End Function
' End of Window Instructions for AbstractWindedtblAliAFIN23PrimeEPrime

#End Region 'Instruction Functions

#Region " ** WINDOW 800 GetWindowInstructionValue_Case800 Starts ** "
    ''' <summary>
    ''' Sets a base lookup depending on whether the glass type is Prime LowE, always appends the
    ''' current-instance value for 775 and MGLS, then adds a glass suffix, and for series 21 to 24
    ''' may add "-23". For example, "LowE-PLUS" glass in series 22 with a call height of 81 gives
    ''' lookup496 + instance + "MGLS" + "EN-Di89" + "-23".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case800(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim oAttributes As BOMLookupRoutineAttributes
Dim oRule As BOMRule
Dim rc As String = string.empty
Dim oWin As WeltaRia.AWindow = SourceWindow 'ParadigmWindow
Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window and attached to oRule along with
        ' the window before any rule is evaluated.
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
	oRule = New BOMRule()
        oRule.Window = oWin
            oRule.Wrapping = oWrap
            oRule.GrilleApp = oGrilleApp
Dim holdString As String = String.empty
Dim bEvalRes As Boolean
' winProps is built from oWin and supplies the answer and dimension values that this function and
' its helpers test.
Dim winProps As New WindowInfo_WNAIV800(oWin)
 	' oAttributes links lookups and custom values to this window and assembly, and each
 	' CustomBOMValue call wraps it in a new parameter object.
 	oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    oRule.SetMainProperties(90389, 0, 0, 0, 0, 0)
    ' Rules 90389 and 90390 test the same answer with opposite outcomes, so for a given answer
    ' only one of them sets the base value.
    bEvalRes = Not (CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE")
    If bEvalRes = True Then
        ' This helper assigns rc instead of appending to it; rc is still empty at this point.
        rc = GetWindowInstructionValue_Case800_R90389(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    oRule.SetMainProperties(90390, 0, 0, 0, 0, 0)
    bEvalRes = CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE"
    If bEvalRes = True Then
        ' For Prime LowE glass, lookup 605 is used instead of lookup 496.
        rc = GetWindowInstructionValue_Case800_R90390(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
' Forced true so that the instance value and MGLS are appended after the base lookup whichever
' branch ran.
bEvalRes = True
    If bEvalRes = True Then
        holdString = CustomBOMValue("GETCURRENTAINST775", New CustomBOMValueParam(oAttributes))
        rc = rc + holdString
        AddHistoryLogEntryCustomFunctionRule(70394, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "GETCURRENTAINST775")
        holdString = "MGLS"
        rc = rc + holdString
        AddHistoryLogEntryStandardValueRule(70395, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "MGLS")
    End If
    ' The four suffix rules below cover Low-E/Argon, LowE-PLUS, Prime LowE and every other answer,
    ' so a single answer value adds exactly one of EN6, EN-Di89, EN-366 or CL.
    oRule.SetMainProperties(90004, 0, 800, 0, 0, 0)
    bEvalRes = CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Low-E/Argon"
    If bEvalRes = True Then
        holdString = "EN6"
        rc = rc + holdString
        AddHistoryLogEntryStandardValueRule(90004, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "EN6")
    End If
    oRule.SetMainProperties(88398, 0, 800, 0, 0, 0)
    bEvalRes = CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "LowE-PLUS"
    If bEvalRes = True Then
        holdString = "EN-Di89"
        rc = rc + holdString
        AddHistoryLogEntryStandardValueRule(88398, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "EN-Di89")
    End If
    oRule.SetMainProperties(90386, 0, 800, 0, 0, 0)
    bEvalRes = CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE"
    If bEvalRes = True Then
        holdString = "EN-366"
        rc = rc + holdString
        AddHistoryLogEntryStandardValueRule(90386, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "EN-366")
    End If
    oRule.SetMainProperties(88399, 0, 800, 0, 0, 0)
    ' CL is the fallback: the chained Ifs leave bEvalRes true only when the answer is none of the
    ' three Low-E types, so "Clear" ends with MGLSCL.
    bEvalRes = Not (CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Low-E/Argon")
    bEvalRes = If(bEvalRes = True, If(CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "LowE-PLUS", 0, 1), 0)
    bEvalRes = If(bEvalRes = True, If(CSRuleVariableValue(oRule,New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE", 0, 1), 0)
    If bEvalRes = True Then
        holdString = "CL"
        rc = rc + holdString
        AddHistoryLogEntryStandardValueRule(88399, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "CL")
    End If
    ' The series check is an OR over 21, 22, 23 and 24, and each later comparison runs only while
    ' no earlier one has matched.
    bEvalRes = winProps.iSeriesID = 21
	If bEvalRes = False Then
            bEvalRes = winProps.iSeriesID = 22
	End If
	If bEvalRes = False Then
		bEvalRes = winProps.iSeriesID = 23
	End If
    	If bEvalRes = False Then
        	bEvalRes = winProps.iSeriesID = 24
	End If
    If bEvalRes = True Then
        ' R89751 applies its own height and glass tests, so being in one of these series is not
        ' enough to change rc.
        rc = GetWindowInstructionValue_Case800_R89751(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
End Function

    ''' <summary>
    ''' Sets rc to the lookup-496 value and logs it as GetValue, replacing the rc that was passed
    ''' in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case800_R90389(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV800, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
Dim ValueRuleIsUsed As Boolean = True
' Instruction begin id 90389: Simple Value - then - If Standard Value
' Block begin id 10283: Simple Value - then - If Standard Value
   If ValueRuleIsUsed = True then
' Block begin id 1085: Standard Value
   SubRC = CustomBOMValue("InstTableLookup496(634,635,773)", New CustomBOMValueParam(oAttributes))
    rc = SubRC
     AddHistoryLogEntryCustomFunctionRule(70393, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Instruction, "InstTableLookup496(634,635,773)")
' Block end id 1085: Standard Value
    End If
' Block end id 10283: Simple Value - then - If Standard Value
    Return rc
End Function

    ''' <summary>
    ''' Works like R90389 but uses lookup 605, which the caller chooses for Prime LowE glass.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case800_R90390(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV800, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
Dim ValueRuleIsUsed As Boolean = True
' Instruction begin id 90390: Simple Value - then - If Standard Value
' Block begin id 10284: Simple Value - then - If Standard Value
   If ValueRuleIsUsed = True then
' Block begin id 1086: Standard Value
   SubRC = CustomBOMValue("InstTableLookup605(634,635,773)", New CustomBOMValueParam(oAttributes))
    rc = SubRC
     AddHistoryLogEntryCustomFunctionRule(90391, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Instruction, "InstTableLookup605(634,635,773)")
' Block end id 1086: Standard Value
    End If
' Block end id 10284: Simple Value - then - If Standard Value
    Return rc
End Function

    ''' <summary>
    ''' Appends "-23" when DV3_CallHeightValue equals 81 and the glass type is not Prime LowE. With
    ''' Prime LowE glass, the caller has already appended EN-366 and no "-23" follows.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case800_R89751(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV800, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bEP As Boolean = False
Dim bEF As Boolean = False
Dim SubRC As String = String.empty
Dim UsedRuleNames As String() = Nothing
oRule.SetMainProperties(89750, 0, 800, 0, 0, 0)
' Instruction begin id 89750: Simple Value - then - If Standard Value
' Block begin id 8891: Simple Value - then - If Standard Value
    bEP = winProps.DV3_CallHeightValue = 81
    ' A "Prime LowE" answer gives 0 (False), which cancels a matching height.
    bEP = If(bEP = True, If(CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.qtext, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.sGlass, "Glass", "Glass Type")) = "Prime LowE", 0, 1), 0)
    If bEP = True Then
        SubRC = "-23"
    rc = rc + SubRC
     ' This entry is logged under rule 89750, the id set on oRule above.
     AddHistoryLogEntryStandardValueRule(89750, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Instruction, "-23")
    End If
    Return rc
End Function

#End Region 'Instruction Functions

    #End Region

End Class
