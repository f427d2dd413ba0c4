' Builds bill-of-materials instruction strings for window cases 799 and 798 by passing one running
' result, rc, through a chain of rule methods that each return it changed or unchanged. The case
' 798 entry point sets up a shared rule object, window properties and lookup attributes, then
' picks rule groups by series ID; the group methods pick value builders by glass-type answers. A
' rule condition is read through CSRuleVariableValue after oRule.SetMainProperties has set up the
' shared rule object, and custom conditions are cached on winProps behind CFNotSet flags so each
' runs at most once per window object. Each change to rc sets, appends or prepends text and is
' logged to history with its rule ID, so the order of calls decides the final string.
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Calculations (GetWindowInstructionValue) "

    ''' <summary>
    ''' Case 799 glass rule. It replaces rc with a table lookup when either side's panel glass is
    ''' "Bronze" and that side's row condition holds. It then always appends the current instruction
    ''' 774 value and "MGLS". After that it adds "BZ" for bronze and "GR" for grey. For example,
    ''' exterior "Bronze" with an exterior row gives lookup + AINST774 + "MGLS" + "BZ".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R90174(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        ' oRule is one shared object that is set up again before each rule's conditions. Later in
        ' this method the same object is set to 67995 and then 67996, so each condition must
        ' follow its own SetMainProperties call.
        oRule.SetMainProperties(90170, 0, 799, 0, 0, 0)
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Type")) = "Bronze")
        If bCondition Then
            ' Lazy cache: the custom condition is evaluated only the first time it is needed. The
            ' result is stored on winProps and the flag is cleared, so later checks here and in
            ' other rule methods that share winProps reuse the stored Boolean. If no glass answer
            ' ever matches, the condition is never computed.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The interior side is tried only if the exterior test failed, either because the answer
        ' was not "Bronze" or because the exterior row condition was false.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Type")) = "Bronze")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            ' This assignment overwrites rc entirely and discards whatever text came in. That is
            ' why the history action is SetValue rather than Append.
            sValue = CustomBOMValue("InstTableLookup500(634,635,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            ' The history entry records rc as it stands after the change, together with the lookup
            ' expression that produced it.
            AddHistoryLogEntryCustomFunctionRule(90170, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "InstTableLookup500(634,635,774)")
        End If
        ' The condition is forced True, so this block always runs. When the lookup above was
        ' skipped, the 774 value and "MGLS" are appended to the incoming rc instead of to a fresh
        ' lookup result.
        bCondition = True
        If bCondition Then
            ' Each history call in this block records the cumulative rc, so successive entries
            ' show the string growing step by step.
            sValue = CustomBOMValue("GETCURRENTAINST774", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= sValue
            AddHistoryLogEntryCustomFunctionRule(90166, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GETCURRENTAINST774")
            sValue = "MGLS"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(90165, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "MGLS")
        End If
        ' Rule 67995 is a four-way OR, tried in this order: exterior Bronze, interior Bronze,
        ' exterior "Bronze, Low-E/Argon", interior "Bronze, Low-E/Argon". Each alternative also
        ' needs the row condition for its own side.
        oRule.SetMainProperties(67995, 0, 799, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Type")) = "Bronze")
        If bCondition Then
            ' If the first block has already cleared this flag, the cached exterior result is
            ' reused here and CustomCondition is not called again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Type")) = "Bronze")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' The Low-E/Argon variants are checked only after both plain Bronze tests have failed.
        ' Either kind of match leads to the same "BZ" append.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' "BZ" is appended after "MGLS", so a matching bronze window ends with "...MGLSBZ".
        If bCondition Then
            sValue = "BZ"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(67995, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BZ")
        End If
        ' Rule 67996 repeats the bronze pattern with "Grey" answers. The two groups are checked
        ' independently, so both can fire. For example, exterior Bronze with an exterior row and
        ' interior Grey with an interior row gives "...MGLSBZGR".
        oRule.SetMainProperties(67996, 0, 799, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Type")) = "Grey")
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Type")) = "Grey")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' "GR" is always appended last, after any "BZ".
        If bCondition Then
            sValue = "GR"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(67996, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GR")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case 799 purchasing rule. It puts "PTO" in front of rc when either side's purchasing answer
    ''' is "PTOGlass" or "PTOGlassOnlyProject" and that side's row condition holds. The four
    ''' alternatives are tried exterior first, then interior, for each answer in turn.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R84873(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(84872, 0, 799, 0, 0, 0)
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Purchasing")) = "PTOGlass")
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_InteriorPanelGlassPurchasingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV12_Glass_InteriorPanelGlassPurchasingAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Purchasing")) = "PTOGlass")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' "PTOGlassOnlyProject" is tested only after both "PTOGlass" checks have failed. Both
        ' answers lead to the same prefix.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.Options, "Glass", "Exterior Panel Glass Purchasing")) = "PTOGlassOnlyProject")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_InteriorPanelGlassPurchasingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV12_Glass_InteriorPanelGlassPurchasingAnswer, RuleSections.Options, "Glass", "Interior Panel Glass Purchasing")) = "PTOGlassOnlyProject")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            sValue = "PTO"
            ' Prepending keeps the existing text: rc "ABC" becomes "PTOABC". If another prepend
            ' rule also runs on the same rc, each call adds its own prefix, giving "PTOPTOABC".
            rc = sValue & rc
            AddHistoryLogEntryStandardValueRule(84872, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "PTO")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gate for rule 86272. It fires when either the width answer or the height answer is "Custom".
    ''' These values are read straight from winProps, without CSRuleVariableValue and without a
    ''' SetMainProperties call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R86271(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bCondition As Boolean = (winProps.DV13_CallWidthAnswer = "Custom")
        If Not bCondition Then
            bCondition = (winProps.DV14_CallHeightAnswer = "Custom")
        End If
        If bCondition Then
            ' rc is passed to the builder and replaced by what it returns, so the prefix it adds
            ' is kept.
            rc = GetWindowInstructionValue_Case799_R86272(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' An unconditional builder: it always puts "PTO" in front of rc and logs the change as a
    ''' Prepend under rule 86270.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R86272(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = "PTO"
            rc = sValue & rc
            AddHistoryLogEntryStandardValueRule(86270, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "PTO")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-23" when the call height value is exactly 81 and the glass type is anything other
    ''' than "Prime LowE". The height is compared as a Single with exact equality, so 81.0 matches
    ''' and 80.99 does not. AndAlso skips the glass lookup when the height differs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R89727(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(89726, 0, 799, 0, 0, 0)
        Dim bCondition As Boolean = (winProps.DV15_CallHeightValue = 81.0F)
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "Prime LowE")
        If bCondition Then
            sValue = "-23"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(89726, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "-23")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 798. It binds a new rule object to the window, its parent wrapping and
    ''' its grille app, and builds winProps and attributes once. It then runs three series-based
    ''' groups in order on the same rc, starting from an empty string. The first two groups exclude
    ''' each other: series 18 or 1 go only to R89999. Series 21 to 24 also pass the first test, so
    ''' they run R89996 first and then R89729 on its result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' The wrapping and grille app are taken from the window and stored on oRule, the one rule
        ' object passed to every group method below.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim bCondition As Boolean
        ' A single winProps instance is shared by all groups, so anything cached on it during one
        ' group is still there for the next.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV798(oWindow)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Group one covers every series except 18 and 1, including series the later groups never
        ' test.
        bCondition = (winProps.iSeriesID <> 18)
        bCondition = bCondition AndAlso (winProps.iSeriesID <> 1)
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R89996(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Group two is the exact complement of group one, so exactly one of the first two groups
        ' runs.
        bCondition = (winProps.iSeriesID = 18)
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 1)
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R89999(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Group three runs in addition to group one, after it, and receives the rc that group one
        ' produced.
        bCondition = (winProps.iSeriesID = 21)
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 23)
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 24)
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R89729(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses a case 798 glass builder from the single glass-type answer. Any type other than the
    ''' five listed goes to 90154. "LowE-PLUS" goes to 90155, "Prime LowE" to 90362, and the three
    ''' Low-E/Argon variants to 90187. Every builder shown overwrites rc, so if more than one ran,
    ''' the last would decide the lookup part.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R89996(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV798, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Unlike the case 799 rules, these calls pass 0 as the third argument to
        ' SetMainProperties.
        oRule.SetMainProperties(90154, 0, 0, 0, 0, 0)
        ' AndAlso stops at the first match among the excluded types, so the answer is read again
        ' only while it is still unmatched.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "Low-E/Argon")
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "LowE-PLUS")
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "Grey, Low-E/Argon")
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "Bronze, Low-E/Argon")
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) <> "Prime LowE")
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R90154(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90155, 0, 0, 0, 0, 0)
        ' Each later rule sets up oRule again before its own check, so the condition is evaluated
        ' under that rule's ID rather than the previous one.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) = "LowE-PLUS")
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R90155(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90362, 0, 0, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) = "Prime LowE")
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R90362(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90187, 0, 0, 0, 0, 0)
        ' OR chain: "Low-E/Argon", then "Grey, Low-E/Argon", then "Bronze, Low-E/Argon". Any one
        ' of them sends rc to rule 90187.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) = "Low-E/Argon")
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) = "Grey, Low-E/Argon")
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Options, "Glass", "Glass Type")) = "Bronze, Low-E/Argon")
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case798_R90187(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Default glass builder. It replaces rc with table lookup 496, appends the current instruction
    ''' 773 value and then "MGLSCL". The three steps are logged under 90180, 90179 and 90178.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90154(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV798, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean = True
        If bCondition Then
            ' The function name and its arguments travel to CustomBOMValue as one string, and the
            ' same string is recorded in history, so both must be changed together.
            sValue = CustomBOMValue("InstTableLookup496(634,635,773)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            ' Assignment rather than &=: anything earlier rules put in rc is dropped here.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(90180, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "InstTableLookup496(634,635,773)")
            sValue = CustomBOMValue("GETCURRENTAINST773", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= sValue
            AddHistoryLogEntryCustomFunctionRule(90179, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GETCURRENTAINST773")
            sValue = "MGLSCL"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(90178, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "MGLSCL")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' LowE-PLUS builder. It has the same three steps as the default builder but uses lookup 497
    ''' and the suffix "MGLSEN-Di89". It logs under 90156, 90157 and 89997.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90155(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV798, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = CustomBOMValue("InstTableLookup497(634,635,773)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(90156, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "InstTableLookup497(634,635,773)")
            sValue = CustomBOMValue("GETCURRENTAINST773", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= sValue
            AddHistoryLogEntryCustomFunctionRule(90157, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GETCURRENTAINST773")
            ' The suffix is appended last, after the 773 value, so the lookup part comes first and
            ' the suffix ends the string.
            sValue = "MGLSEN-Di89"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(89997, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "MGLSEN-Di89")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Prime LowE builder. It is identical in shape and suffix to the LowE-PLUS builder; only the
    ''' lookup table (604) and the history rule IDs (90363 to 90365) differ.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case798_R90362(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV798, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = CustomBOMValue("InstTableLookup604(634,635,773)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            ' As in the other builders, this overwrites rc, so the lookup is the start of the
            ' final string.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(90363, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "InstTableLookup604(634,635,773)")
            sValue = CustomBOMValue("GETCURRENTAINST773", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= sValue
            AddHistoryLogEntryCustomFunctionRule(90364, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GETCURRENTAINST773")
            sValue = "MGLSEN-Di89"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(90365, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "MGLSEN-Di89")
        End If
        Return rc
    End Function

#End Region

#Region " Attribute Calculations (GetWindowAttribute) "


#End Region

#Region " Custom Functions (CustomBOMFunction) "


#End Region

End Class
