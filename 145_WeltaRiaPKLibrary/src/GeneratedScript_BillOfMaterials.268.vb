' Computes text values for bill-of-materials window instructions, with one private function per
' instruction case that takes a window, an assembly ID and an instruction ID and returns a string.
' Every case function wraps the window, its parent wrapping and its grille app in a BOMRule, reads
' answers through a per-case WindowInfo object, then tests rules in a fixed order where each hit
' either replaces or appends to the result. Each hit is recorded through
' AddHistoryLogEntryStandardValueRule with its rule number, so the log follows the order in which
' rules fired. Cases 1041 and 1042 hand a client-specific override to a helper that receives the
' same rule, WindowInfo and attribute objects and returns the updated value, and custom conditions
' are cached on the WindowInfo object through paired CFNotSet_ and CF_ fields.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns "PS" or "MS" depending on the assembly and the exterior-view operating panel answer,
    ''' or an empty string when no rule matches; later rules overwrite earlier ones, so the PK34
    ''' check has the last word.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case819(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        'Unit
        Dim winProps As New WindowInfo_WNAIV819(CurrentWindow)
        ' The rule properties are set before this rule's variables are read, so the
        ' CSRuleVariableValue lookups below run with rule 68895 on oRule; the next rule resets
        ' them to 68896.
        oRule.SetMainProperties(68895, 0, 819, 0, 0, 0)
        ' Assemblies 130 and 173 always get "PS"; assembly 132 gets it only when the base product
        ' type is PK40 and the panel answer is a center panel operating left or right. Example:
        ' assembly 132, base PK40, answer "Center Panel Operating Left" gives "PS", while the same
        ' answer with another base type matches neither this rule nor the next, leaving rc empty.
        If AssemblyID = 130 OrElse AssemblyID = 173 OrElse (AssemblyID = 132 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse (AssemblyID = 132 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then rc2 = "PS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(68895, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PS")
        oRule.SetMainProperties(68896, 0, 819, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as 131, or 172, or (132 and the answer
        ' is neither center panel value); there is no PK40 test here, so any 132 assembly with a
        ' non-center answer gets "MS".
        If AssemblyID = 131 OrElse AssemblyID = 172 OrElse AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" Then rc2 = "MS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(68896, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "MS")
        ' Tested last and against iPType rather than iBasePType, so a PK34 window gets "PS"
        ' whatever the assembly rules chose, and even when none of them matched.
        If winProps.iPType = ProductTypes.PK34 Then rc2 = "PS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(72428, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PS")
        Return rc
    End Function

    ''' <summary>
    ''' Follows case 819 with the assembly groups swapped: 131 and 172 get "PS" here while 173 and
    ''' 132 get "MS", and assembly 130 is the one split by base type and panel answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case820(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        'Unit
        Dim winProps As New WindowInfo_WNAIV820(CurrentWindow)
        oRule.SetMainProperties(68898, 0, 820, 0, 0, 0)
        ' OrElse stops at the first true term, so 131 and 172 match without any panel lookup, and
        ' for 130 the answer is read only once the base type is PK40. Example: assembly 130, base
        ' PK40, answer "Center Panel Operating Right" gives "PS".
        If AssemblyID = 131 OrElse AssemblyID = 172 OrElse (AssemblyID = 172 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse (AssemblyID = 172 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.PK40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then rc2 = "PS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(68898, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PS")
        oRule.SetMainProperties(68899, 0, 820, 0, 0, 0)
        ' By precedence this is (130 and the answer is neither center panel value), or 173, or
        ' 132. Example: assembly 130 with a non-center answer gets "MS" whatever its base type,
        ' while 130 with a center answer and a non-PK40 base matches neither rule and stays empty.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" OrElse AssemblyID = 173 OrElse AssemblyID = 132 Then rc2 = "MS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(68899, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "MS")
        ' As in case 819, the PK34 check runs last and overrides any earlier value with "PS",
        ' logged under its own rule number.
        If winProps.iPType = ProductTypes.PK34 Then rc2 = "PS" : rc = rc2 : AddHistoryLogEntryStandardValueRule(72429, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PS")
        Return rc
    End Function

    ''' <summary>
    ''' Builds a letter code by concatenation rather than replacement: "B" always, then "L" and "R"
    ''' appended when their custom conditions hold, giving "B", "BL", "BR" or "BLR".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case823(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV823(CurrentWindow)
        ' The attribute object carries the window and assembly into each CustomCondition call
        ' through CustomBOMValueConditionParam.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'OPCO-133
        If True Then rc2 = "B" : rc = rc2 : AddHistoryLogEntryStandardValueRule(68912, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "B")
        ' Custom conditions are evaluated lazily: while the CFNotSet_ flag is set, the check runs
        ' CustomCondition and stores the outcome in the matching CF_ field, and clearing the flag
        ' makes later checks on the same winProps reuse that stored result.
        If winProps.CFNotSet_AcI819Cms Then winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI819Cms = False
        ' Appends "L" to the existing value instead of replacing it, and logs the step with the
        ' ClearCheck action where the replacing rules use Set.
        If winProps.CF_AcI819Cms Then rc2 = "L" : rc = rc & rc2 : AddHistoryLogEntryStandardValueRule(68913, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ClearCheck, BomHistoryTargets.Value, "L")
        If winProps.CFNotSet_AcI820Cms Then winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI820Cms = False
        ' Checked after "L", so the letter order is fixed: when both conditions hold the result is
        ' "BLR", logged under 68912, 68913 and 68914 in that order.
        If winProps.CF_AcI820Cms Then rc2 = "R" : rc = rc & rc2 : AddHistoryLogEntryStandardValueRule(68914, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ClearCheck, BomHistoryTargets.Value, "R")
        Return rc
    End Function

    ''' <summary>
    ''' Returns "0" by default, "1" for complete units scheduled as new construction, and possibly
    ''' "1" for complete units of particular clients through the R86140 helper; Parts and Machinery
    ''' product types always keep the default.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1041(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV1041(CurrentWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Dev 19
        If True Then rc2 = "0" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79795, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "0")
        ' The "0" default is already in rc here, so a rule that does not fire leaves "0" rather
        ' than an empty string; properties are set for rule 79794 before its unit type and
        ' scheduling answers are read.
        oRule.SetMainProperties(79794, 0, 1041, 0, 0, 0)
        If winProps.iPType <> ProductTypes.Parts AndAlso winProps.iPType <> ProductTypes.Machinery AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.UnitType, "Unit Type", "Unit Type")) = "Complete Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SchedulingPriorityAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_SchedulingPriorityAnswer, RuleSections.UnitType, "Unit Type", "Scheduling Priority")) = "New Construction" Then rc2 = "1" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79794, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "1")
        ' Rule 86140 is set up with zeros where the other rules pass the instruction number, and
        ' this is the rule state the helper receives.
        oRule.SetMainProperties(86140, 0, 0, 0, 0, 0)
        ' The helper runs only for complete units that are not Parts or Machinery; it gets the
        ' current rc and returns it unchanged when no client condition holds, so a "1" from rule
        ' 79794 survives.
        If winProps.iPType <> ProductTypes.Parts AndAlso winProps.iPType <> ProductTypes.Machinery AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.UnitType, "Unit Type", "Unit Type")) = "Complete Unit" Then rc = GetWindowInstructionValue_Case1041_R86140(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        Return rc
    End Function

    ''' <summary>
    ''' Sets the value to "1" when any of five client custom conditions holds, otherwise returns the
    ''' incoming rc; it shares winProps with the caller, so condition results cached here stay on
    ''' that object.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1041_R86140(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1041, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rc2 As String = String.Empty
        'Change Condition as Bug 86130 assigned to Coders
        If winProps.CFNotSet_IsClientM6262 Then winProps.CF_IsClientM6262 = CustomCondition("IsClientM6262", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientM6262 = False
        ' Conditions are tried in a fixed order and each later one runs only while bCondition is
        ' still false, so evaluation stops at the first true condition and the ones after it are
        ' not computed.
        Dim bCondition As Boolean = winProps.CF_IsClientM6262
        If Not bCondition Then
            If winProps.CFNotSet_IsClientV1045 Then winProps.CF_IsClientV1045 = CustomCondition("IsClientV1045", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientV1045 = False
            bCondition = winProps.CF_IsClientV1045
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientP6682 Then winProps.CF_IsClientP6682 = CustomCondition("IsClientP6682", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientP6682 = False
            bCondition = winProps.CF_IsClientP6682
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isClientA3293 Then winProps.CF_isClientA3293 = CustomCondition("isClientA3293", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isClientA3293 = False
            bCondition = winProps.CF_isClientA3293
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsGroupClientPELVEVEX Then winProps.CF_IsGroupClientPELVEVEX = CustomCondition("IsGroupClientPELVEVEX", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsGroupClientPELVEVEX = False
            bCondition = winProps.CF_IsGroupClientPELVEVEX
        End If
        ' The hit is logged under 86130, not the 86140 number the caller set on oRule.
        If bCondition Then rc2 = "1" : rc = rc2 : AddHistoryLogEntryStandardValueRule(86130, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "1")
        Return rc
    End Function

    ''' <summary>
    ''' Same layout as case 1041 with text values: "-" by default, and "NC" for new-construction
    ''' complete units or for listed clients through the R86141 helper.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1042(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV1042(CurrentWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Dev 19
        If True Then rc2 = "-" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79799, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "-")
        oRule.SetMainProperties(79798, 0, 1042, 0, 0, 0)
        ' The product type tests come first, so the answer lookups run only for types other than
        ' Machinery and Parts.
        If winProps.iPType <> ProductTypes.Machinery AndAlso winProps.iPType <> ProductTypes.Parts AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.UnitType, "Unit Type", "Unit Type")) = "Complete Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SchedulingPriorityAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_SchedulingPriorityAnswer, RuleSections.UnitType, "Unit Type", "Scheduling Priority")) = "New Construction" Then rc2 = "NC" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79798, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "NC")
        oRule.SetMainProperties(86141, 0, 0, 0, 0, 0)
        ' Passes the current "-" or "NC" value to the helper, which replaces it with "NC" only
        ' when a client condition holds.
        If winProps.iPType <> ProductTypes.Machinery AndAlso winProps.iPType <> ProductTypes.Parts AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.UnitType, "Unit Type", "Unit Type")) = "Complete Unit" Then rc = GetWindowInstructionValue_Case1042_R86141(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same five client conditions as the case 1041 helper, but tries V1045 before M6262;
    ''' the order changes which CustomCondition calls run, not the outcome.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1042_R86141(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1042, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rc2 As String = String.Empty
        'Change Condition as Bug 86130 assigned to Coders
        If winProps.CFNotSet_IsClientV1045 Then winProps.CF_IsClientV1045 = CustomCondition("IsClientV1045", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientV1045 = False
        Dim bCondition As Boolean = winProps.CF_IsClientV1045
        If Not bCondition Then
            If winProps.CFNotSet_IsClientM6262 Then winProps.CF_IsClientM6262 = CustomCondition("IsClientM6262", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientM6262 = False
            bCondition = winProps.CF_IsClientM6262
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientP6682 Then winProps.CF_IsClientP6682 = CustomCondition("IsClientP6682", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsClientP6682 = False
            bCondition = winProps.CF_IsClientP6682
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isClientA3293 Then winProps.CF_isClientA3293 = CustomCondition("isClientA3293", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isClientA3293 = False
            bCondition = winProps.CF_isClientA3293
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsGroupClientPELVEVEX Then winProps.CF_IsGroupClientPELVEVEX = CustomCondition("IsGroupClientPELVEVEX", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsGroupClientPELVEVEX = False
            bCondition = winProps.CF_IsGroupClientPELVEVEX
        End If
        ' Logged under 86131, while the caller set 86141 on oRule.
        If bCondition Then rc2 = "NC" : rc = rc2 : AddHistoryLogEntryStandardValueRule(86131, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "NC")
        Return rc
    End Function

    ''' <summary>
    ''' Returns "2W" when the window's product type, a custom height condition or its series
    ''' qualifies, and "-" otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1045(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim CurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = CurrentWindow.ParentWrapping
        oGrilleApp = CurrentWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim rc2 As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV1045(CurrentWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Dev19
        If True Then rc2 = "-" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79893, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "-")
        ' Three stages are tried in order, and later ones are skipped once one is true: product
        ' type PK40 or PK03, then the cached isCallHeight80 custom condition, then series 19 or
        ' 24. Example: a PK03 window gets "2W" without the custom condition being computed.
        Dim bCondition As Boolean = winProps.iPType = ProductTypes.PK40 OrElse winProps.iPType = ProductTypes.PK03
        If Not bCondition Then
            If winProps.CFNotSet_isCallHeight80 Then winProps.CF_isCallHeight80 = CustomCondition("isCallHeight80", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallHeight80 = False
            bCondition = winProps.CF_isCallHeight80
        End If
        ' The series test decides only windows whose product type and height condition both
        ' failed.
        If Not bCondition Then bCondition = winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24
        ' Replaces the "-" default with "2W" and logs it under 79894, separate from the default's
        ' rule number 79893.
        If bCondition Then rc2 = "2W" : rc = rc2 : AddHistoryLogEntryStandardValueRule(79894, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "2W")
        Return rc
    End Function

End Class
