' Derives a text instruction value for case 1134 from a window's glass answers by walking a tree
' of rule methods that share one signature and pass the running result rc from call to call.
' Branch methods stamp the shared oRule with a rule number, compare one answer held on winProps
' against fixed literals, and hand rc to the matching child. Leaf methods replace rc with a
' constant and record a history entry for it. Checks within a branch run one after another rather
' than as exclusive cases, so when several children fire, the last assignment is the one returned.
' The row-based path caches two custom conditions on winProps, so that instance carries state
' between calls.
Imports System
Imports Microsoft.VisualBasic
Imports ZALDETIA.DataLayer
Imports ZALDETIA.ServerLibrary
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataFunctionality
Imports ZALDETIA.BOMFunctionality
Imports Microsoft.VisualBasic.CompilerServices


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Chooses among five glass-type groups using QV3_Glass_GlassTypeAnswer. Before each check,
    ''' SetMainProperties receives the number that matches the suffix of the method it guards (90493
    ''' for R90493, 90504 for R90504, and so on), so oRule holds that number while that check's
    ''' comparisons run. The literal sets are disjoint, so if the answer reads the same on every
    ''' call, at most one child fires. An answer outside all sets, including Nothing or empty,
    ''' returns rc as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90497(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90493, 0, 0, 0, 0, 0)
        ' OrElse stops at the first literal that matches. For "Grey", the "Clear" comparison
        ' fails, "Grey" matches, and the "Bronze" comparison is never built or evaluated. A fresh
        ' RuleVariable is created for every comparison that does run.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Clear" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Grey" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Bronze") Then
            ' rc is passed ByVal, so the child's result takes effect only through this assignment;
            ' without it rc would stay unchanged. Here "Clear", "Grey" and "Bronze" all lead to
            ' "Clear".
            rc = GetWindowInstructionValue_Case1134_R90493(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' oRule is stamped again even when the previous check matched, so it reflects the check
        ' now being evaluated rather than the last one that fired.
        oRule.SetMainProperties(90504, 0, 0, 0, 0, 0)
        ' "LowE-PLUS" and "Prime LowE" both yield "LowE Di89" through R90504.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Prime LowE") Then
            rc = GetWindowInstructionValue_Case1134_R90504(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90502, 0, 0, 0, 0, 0)
        ' The four Low-E/Argon answers (plain, Grey, Bronze and V-Groove) all collapse to "LowE"
        ' through R90502.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Grey, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Bronze, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") Then
            rc = GetWindowInstructionValue_Case1134_R90502(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90575, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)") Then
            rc = GetWindowInstructionValue_Case1134_R90575(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90577, 0, 0, 0, 0, 0)
        ' "Custom" maps to "CUSTOM-N/A" through R90577.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Custom") Then
            rc = GetWindowInstructionValue_Case1134_R90577(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' If no group matched, this is the caller's incoming value unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Leaf for the Clear/Grey/Bronze group. ruleApplies starts as True and is never changed, so
    ''' the branch always runs: rc becomes "Clear" and a standard-value history entry is written.
    ''' The logged rule number, 90488, differs from the 90493 the caller stamped on oRule, so the
    ''' log names a different number from the one on oRule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90493(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "Clear"
            ' rc is overwritten outright, so whatever the caller passed in is discarded on this
            ' path.
            rc = ruleValue
            ' Arguments in order: a rule number, the value just assigned, the assembly and
            ' instruction being resolved, two -1 values, the action for a standard value
            ' assignment, the target for an instruction value, and the same literal again as text.
            AddHistoryLogEntryStandardValueRule(90488, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "Clear")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same leaf shape as R90493: sets rc to "LowE Di89" and logs it under rule number 90505.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90504(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE Di89"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90505, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE Di89")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE" and logs it under rule number 90503.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90502(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90503, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "BLINDS" and logs it under rule number 90576.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90575(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "BLINDS"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90576, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "BLINDS")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "CUSTOM-N/A" and logs it under rule number 90578.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90577(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "CUSTOM-N/A"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90578, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "CUSTOM-N/A")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A second glass-type branch over the same QV3_Glass_GlassTypeAnswer, with a narrower map than
    ''' R90497. "Clear", "Grey" and "Bronze" give "Clear"; only plain "Low-E/Argon" gives "LowE";
    ''' "Prime LowE" gives "LowE Di89"; "Custom" gives "CUSTOM-N/A". Answers such as "LowE-PLUS",
    ''' "Grey, Low-E/Argon" or the blinds option match nothing here. In that case rc keeps whatever
    ''' value it arrived with.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90499(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90501, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Clear" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Grey" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Bronze") Then
            rc = GetWindowInstructionValue_Case1134_R90501(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Checks run in the order 90501, 90507, 90506, 90582, not in numeric order. Each literal
        ' appears only once, so this order affects the result only if the answer could differ
        ' between calls.
        oRule.SetMainProperties(90507, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Low-E/Argon") Then
            rc = GetWindowInstructionValue_Case1134_R90507(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90506, 0, 0, 0, 0, 0)
        ' "Prime LowE" is handled alone here; in R90497 it shares a group with "LowE-PLUS".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Prime LowE") Then
            rc = GetWindowInstructionValue_Case1134_R90506(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90582, 0, 0, 0, 0, 0)
        ' The last check: for "Custom", R90582 supplies the returned value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.rsGlass, "Glass", "Glass Type")) = "Custom") Then
            rc = GetWindowInstructionValue_Case1134_R90582(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns the incoming rc when none of the four checks matched.
        Return rc
    End Function

    ''' <summary>
    ''' Leaf giving "Clear" under history rule number 90500. R90493 assigns the same text but logs
    ''' it under 90488.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90501(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "Clear"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90500, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "Clear")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE" and logs it under rule number 90508.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90507(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90508, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE Di89" and logs it under rule number 90489.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90506(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE Di89"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90489, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE Di89")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "CUSTOM-N/A" and logs it under rule number 90583.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90582(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "CUSTOM-N/A"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90583, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "CUSTOM-N/A")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses the exterior and interior row paths from two custom conditions evaluated on
    ''' oAttributes; it does not call SetMainProperties itself. Both conditions are tested
    ''' independently, so when both are true the exterior path runs first, and any value the
    ''' interior path assigns replaces it. Example: both true, glazing "Thermo Exterior &amp;
    ''' Interior", exterior panel "Clear", interior panel "Low-E/Argon". R90515 sets "CLEAR", then
    ''' R90520 sets "LowE", and "LowE" is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90496(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' CFNotSet_ flags that the condition has not yet been computed for this winProps. The
        ' first call evaluates CustomCondition and stores the result, and later calls with the
        ' same winProps reuse it. The flag is cleared only after CF_ is assigned, so if
        ' CustomCondition throws, the flag stays set and the condition is tried again on the next
        ' call.
        If (winProps.CFNotSet_DoesAssemblyNameContainExteriorRow) Then
            ' CustomCondition receives the condition name and a new parameter object built from
            ' oAttributes; its Boolean result decides the exterior path.
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' Only the flag triggers recomputation, so the cached value is used even if a later call
        ' passes different oAttributes with the same winProps.
        If (winProps.CF_DoesAssemblyNameContainExteriorRow) Then
            rc = GetWindowInstructionValue_Case1134_R90509(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Same caching pattern for the interior condition, with its own flag and field. This
        ' method therefore computes each condition at most once while its flag stays cleared.
        If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        ' Runs after the exterior path, whatever that path's outcome.
        If (winProps.CF_DoesAssemblyNameContainInteriorRow) Then
            rc = GetWindowInstructionValue_Case1134_R90510(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' If neither condition holds, rc comes back untouched.
        Return rc
    End Function

    ''' <summary>
    ''' Exterior path gate: only the three glazing methods listed reach the exterior-panel check in
    ''' R90511. Others, such as "Interior Set Only, Thermo", return rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90509(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90511, 0, 0, 0, 0, 0)
        ' oRule was stamped with 90511 just before, so these three comparisons run under that
        ' number.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.RCV_String, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.rsGlass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.RCV_String, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.rsGlass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.RCV_String, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.rsGlass, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo") Then
            rc = GetWindowInstructionValue_Case1134_R90511(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Maps QV4_Glass_ExteriorPanelGlassTypeAnswer. "LowE-PLUS" gives "LowE Di89", the four
    ''' Low-E/Argon answers give "LowE", and "Clear" gives upper-case "CLEAR". Answers such as plain
    ''' "Grey", "Bronze" or "Custom" match none of these, so an exterior "Grey" panel leaves rc as
    ''' it came in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90511(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90513, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS") Then
            rc = GetWindowInstructionValue_Case1134_R90513(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90514, 0, 0, 0, 0, 0)
        ' Same four Low-E/Argon literals as in R90497, listed here with Bronze before Grey. OrElse
        ' order changes only which comparison stops the chain, not the outcome.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon") Then
            rc = GetWindowInstructionValue_Case1134_R90514(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90515, 0, 0, 0, 0, 0)
        ' The output is upper-case "CLEAR", while the QV3 glass-type leaves return "Clear". A
        ' case-sensitive text comparison of the result therefore sees two different strings.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Exterior Panel Glass Type")) = "Clear") Then
            rc = GetWindowInstructionValue_Case1134_R90515(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE Di89" and logs it under rule number 90490.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90513(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE Di89"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90490, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE Di89")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE" and logs it under rule number 90495.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90514(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90495, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "CLEAR" and logs it under rule number 90516.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90515(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "CLEAR"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90516, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "CLEAR")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Interior path gate: "Thermo Exterior &amp; Interior" and "Interior Set Only, Thermo"
    ''' continue to the interior-panel check. The exterior gate in R90509 also accepts "Thermo
    ''' Exterior &amp; Interior", so an assembly with both row conditions true can reach both panel
    ''' checks.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90510(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90512, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.RCV_String, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.rsGlass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.RCV_String, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.rsGlass, "Glass", "Glazing Method")) = "Interior Set Only, Thermo") Then
            rc = GetWindowInstructionValue_Case1134_R90512(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Maps QV5_Glass_InteriorPanelGlassTypeAnswer, with checks in the order 90517, 90520, 90518.
    ''' "Clear" gives "CLEAR", the four Low-E/Argon answers give "LowE", and "LowE-PLUS" hands rc to
    ''' R90518. The literals do not overlap, so with a stable answer only one of the three fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90512(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90517, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "Clear") Then
            rc = GetWindowInstructionValue_Case1134_R90517(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90520, 0, 0, 0, 0, 0)
        ' Any of these four answers routes to R90520; on the path through R90496, this overwrites
        ' whatever the exterior panel assigned.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon") Then
            rc = GetWindowInstructionValue_Case1134_R90520(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90518, 0, 0, 0, 0, 0)
        ' The last check in the method, so whatever R90518 returns for "LowE-PLUS" is what R90512
        ' returns.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.RCV_String, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.rsGlass, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS") Then
            rc = GetWindowInstructionValue_Case1134_R90518(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "CLEAR" and logs it under rule number 90494.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90517(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "CLEAR"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90494, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "CLEAR")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "LowE" and logs it under rule number 90521. On the path through R90496, it runs
    ''' after any exterior value has been set and replaces it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90520(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        Dim ruleApplies As Boolean = True
        If ruleApplies Then
            ruleValue = "LowE"
            rc = ruleValue
            AddHistoryLogEntryStandardValueRule(90521, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.bhaStandardValueAssigned, NonCS_BillOfMaterials.BomHistoryTargets.bhtInstructionValue, "LowE")
        End If
        Return rc
    End Function

End Class
