' Computes weatherstrip colour values for window BOM instructions 533 to 536, with one private
' function per instruction, each running the same fixed sequence of rules. Each function wraps the
' window in a BOMRule context and a per-instruction WindowInfo object. It then evaluates one named
' custom condition lazily and stores the result in that object, so every later rule reuses it. The
' condition chooses between copying the current assembly's "Active Weatherstrip Color" or its "FX
' WeatherStrip Color" instruction value; two question-answer rules may then replace that with a
' literal code. Each value change is written to the BOM history under the rule id that made it,
' and the last assignment is returned.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface.VSA
Imports WeltaRia.ScriptInterface
Imports WeltaRia.VSA


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Window Instruction Rules"
    ''' <summary>
    ''' Returns the colour for instruction 533 by running four rules in order, where each later rule
    ''' that fires overwrites the result. Worked case: with custom condition A13I493Cfx true and
    ''' answers "Wood", "No Door Stopper" and "White (#141)", the FX colour is copied first (history
    ''' id 43851) and then replaced by "W141" (id 43854), so "W141" is returned. With the condition
    ''' false, only the active colour lookup (id 43839) applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case533(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim W As AWindow = SourceWindow
        Dim PW As MIREVELWrapping = Nothing
        Dim GA As AGrilleApp = Nothing
        PW = W.ParentWrapping
        GA = W.Grilleapp
        ' The rule context carries the window, its parent wrapping and its grille app for
        ' CSRuleVariableValue; the same object serves both question rules, and only its main
        ' properties change between them.
        Dim R As New BOMRule
        R.Window = W
        R.Wrapping = PW
        R.GrilleApp = GA

        Dim CalculatedDisplayValue As String = String.Empty
        Dim CV As String = String.Empty
        ' wi supplies the precomputed question answers passed into each RuleVariable and also
        ' holds the cached custom-condition result, so it must live for the whole call.
        Dim wi As New WindowInfo_WNAIV533(W)
        ' Built once from the source window and assembly id, then shared by every custom-condition
        ' call and both assembly lookups.
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Lazy evaluation: the condition is computed only while its not-set flag is true, then the
        ' flag is cleared so every later guard in this method reuses the stored result instead of
        ' calling CustomCondition again.
        If wi.CFNotSet_A13I493Cfx Then
            wi.CF_A13I493Cfx = CustomCondition("A13I493Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I493Cfx = False
        End If
        ' This block and the next test the same cached flag in opposite senses, so exactly one of
        ' them runs and the result is assigned before the question rules are reached.
        If Not wi.CF_A13I493Cfx Then
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Active Weatherstrip Color")
            ' Logged with the looked-up value and rule id 43839, so the history shows which branch
            ' supplied the colour.
            Me.AddHistoryLogEntryVirtualFunctionRule(43839, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "Active Weatherstrip Color")
            CalculatedDisplayValue = CV
        End If
        ' Normally a no-op here, since the guard above has already cleared the flag; it only
        ' matters if that guard is removed or moved.
        If wi.CFNotSet_A13I493Cfx Then
            wi.CF_A13I493Cfx = CustomCondition("A13I493Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I493Cfx = False
        End If
        If wi.CF_A13I493Cfx Then
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "FX WeatherStrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43851, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "FX WeatherStrip Color")
            CalculatedDisplayValue = CV
        End If
        ' The rule context is given the same id (43854) that this rule's history entry uses, plus
        ' the instruction number 533, before its variables are read.
        R.SetMainProperties(43854, 0, 533, 0, 0, 0)
        ' AndAlso short-circuits, so if the exterior material answer is not "Wood", the moulding
        ' and colour answers are never evaluated; all three strings must match for the rule to
        ' fire.
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "White (#141)" Then
            ' By this point the condition is normally cached from the opening blocks, so this
            ' guard evaluates it only if neither earlier guard did.
            If wi.CFNotSet_A13I493Cfx Then
                wi.CF_A13I493Cfx = CustomCondition("A13I493Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I493Cfx = False
            End If
            ' The literal code applies only when the custom condition also holds, so with the
            ' condition false the active weatherstrip colour from the first lookup is never
            ' overridden.
            If wi.CF_A13I493Cfx Then
                CV = "W141"
                CalculatedDisplayValue = CV
                ' Unlike the lookup entries, this logs a standard value rule whose last argument
                ' is the literal that was set.
                Me.AddHistoryLogEntryStandardValueRule(43854, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W141")
            End If
        End If
        ' Same triple test as the previous rule except for the colour answer ("Cream White (#137)"
        ' instead of "White (#141)"); since this rule runs later, it would win if both matched.
        R.SetMainProperties(43857, 0, 533, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            If wi.CFNotSet_A13I493Cfx Then
                wi.CF_A13I493Cfx = CustomCondition("A13I493Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I493Cfx = False
            End If
            If wi.CF_A13I493Cfx Then
                CV = "W137"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43857, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W137")
            End If
        End If
        ' Returns whichever value was assigned last: a literal code from a matching rule,
        ' otherwise the lookup result chosen by the custom condition.
        Return CalculatedDisplayValue
    End Function

    ''' <summary>
    ''' Same rule sequence as instruction 533, applied to instruction 534 with its own cached
    ''' condition A13I494Cfx and WindowInfo_WNAIV534 answers. History ids are 43858 and 43859 for
    ''' the two lookups, and 43862 and 43865 for the "W141" and "W137" overrides.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case534(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim W As AWindow = SourceWindow
        Dim PW As MIREVELWrapping = Nothing
        Dim GA As AGrilleApp = Nothing
        PW = W.ParentWrapping
        GA = W.Grilleapp
        Dim R As New BOMRule
        R.Window = W
        R.Wrapping = PW
        R.GrilleApp = GA

        Dim CalculatedDisplayValue As String = String.Empty
        Dim CV As String = String.Empty
        Dim wi As New WindowInfo_WNAIV534(W)
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This first guard is where A13I494Cfx is normally evaluated; its single result then
        ' drives all four rules in this method.
        If wi.CFNotSet_A13I494Cfx Then
            wi.CF_A13I494Cfx = CustomCondition("A13I494Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I494Cfx = False
        End If
        If Not wi.CF_A13I494Cfx Then
            ' Default path: when the condition is false, the colour is copied from the current
            ' assembly's active weatherstrip instruction, and no later rule in this method can
            ' change it.
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Active Weatherstrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43858, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "Active Weatherstrip Color")
            CalculatedDisplayValue = CV
        End If
        If wi.CFNotSet_A13I494Cfx Then
            wi.CF_A13I494Cfx = CustomCondition("A13I494Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I494Cfx = False
        End If
        If wi.CF_A13I494Cfx Then
            ' When the condition is true, the FX colour is taken instead, but only provisionally:
            ' either question rule below may overwrite it.
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "FX WeatherStrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43859, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "FX WeatherStrip Color")
            CalculatedDisplayValue = CV
        End If
        ' Rule 43862 runs with instruction number 534 in its main properties; the remaining zero
        ' arguments are the same for every rule in this file.
        R.SetMainProperties(43862, 0, 534, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "White (#141)" Then
            If wi.CFNotSet_A13I494Cfx Then
                wi.CF_A13I494Cfx = CustomCondition("A13I494Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I494Cfx = False
            End If
            If wi.CF_A13I494Cfx Then
                CV = "W141"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43862, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W141")
            End If
        End If
        ' R is reused for the second rule; only SetMainProperties changes, switching the id to
        ' 43865 before its variables are read.
        R.SetMainProperties(43865, 0, 534, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            If wi.CFNotSet_A13I494Cfx Then
                wi.CF_A13I494Cfx = CustomCondition("A13I494Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I494Cfx = False
            End If
            ' Reached only when the condition holds and all three answers match, so it needs the
            ' FX branch above to have run as well.
            If wi.CF_A13I494Cfx Then
                CV = "W137"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43865, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W137")
            End If
        End If
        ' Example: condition true with answers Wood, No Door Stopper and Cream White (#137): the
        ' FX colour is logged under 43859, then replaced by "W137" under 43865, and "W137" is
        ' returned.
        Return CalculatedDisplayValue
    End Function

    ''' <summary>
    ''' Instruction 535 version, driven by condition A13I495Cfx and WindowInfo_WNAIV535 answers. Its
    ''' lookup ids are 43866 and 43867 and its override ids 43870 and 43875; each override id
    ''' appears in both SetMainProperties and the matching history call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case535(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim W As AWindow = SourceWindow
        Dim PW As MIREVELWrapping = Nothing
        Dim GA As AGrilleApp = Nothing
        PW = W.ParentWrapping
        GA = W.Grilleapp
        Dim R As New BOMRule
        R.Window = W
        R.Wrapping = PW
        R.GrilleApp = GA

        Dim CalculatedDisplayValue As String = String.Empty
        Dim CV As String = String.Empty
        Dim wi As New WindowInfo_WNAIV535(W)
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' CustomCondition would receive a new parameter object wrapping the shared attributes, but
        ' only the first guard that finds the flag set actually makes the call.
        If wi.CFNotSet_A13I495Cfx Then
            wi.CF_A13I495Cfx = CustomCondition("A13I495Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I495Cfx = False
        End If
        If Not wi.CF_A13I495Cfx Then
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Active Weatherstrip Color")
            ' The source and instruction names passed to the lookup are repeated here, so the log
            ' records where the copied value came from.
            Me.AddHistoryLogEntryVirtualFunctionRule(43866, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "Active Weatherstrip Color")
            CalculatedDisplayValue = CV
        End If
        If wi.CFNotSet_A13I495Cfx Then
            wi.CF_A13I495Cfx = CustomCondition("A13I495Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I495Cfx = False
        End If
        If wi.CF_A13I495Cfx Then
            ' Same current assembly as the previous lookup, but a different instruction name,
            ' which is the only difference between the two branches.
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "FX WeatherStrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43867, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "FX WeatherStrip Color")
            CalculatedDisplayValue = CV
        End If
        ' Rule id 43870 is used here and again in the history call below; changing only one would
        ' make the logged id disagree with the rule context.
        R.SetMainProperties(43870, 0, 535, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "White (#141)" Then
            If wi.CFNotSet_A13I495Cfx Then
                wi.CF_A13I495Cfx = CustomCondition("A13I495Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I495Cfx = False
            End If
            If wi.CF_A13I495Cfx Then
                CV = "W141"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43870, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W141")
            End If
        End If
        ' A window whose colour answer matches neither listed value keeps the lookup result chosen
        ' above, even when the condition is true.
        R.SetMainProperties(43875, 0, 535, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            If wi.CFNotSet_A13I495Cfx Then
                wi.CF_A13I495Cfx = CustomCondition("A13I495Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I495Cfx = False
            End If
            If wi.CF_A13I495Cfx Then
                CV = "W137"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43875, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W137")
            End If
        End If
        ' The result is a copied instruction value unless one of the two overrides fired, in which
        ' case it is the literal "W141" or "W137".
        Return CalculatedDisplayValue
    End Function

    ''' <summary>
    ''' Instruction 536 version, with condition A13I496Cfx and WindowInfo_WNAIV536 answers; ids
    ''' 43876 and 43877 log the lookups, and 43880 and 43883 log the overrides.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case536(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim W As AWindow = SourceWindow
        Dim PW As MIREVELWrapping = Nothing
        Dim GA As AGrilleApp = Nothing
        PW = W.ParentWrapping
        GA = W.Grilleapp
        Dim R As New BOMRule
        R.Window = W
        R.Wrapping = PW
        R.GrilleApp = GA

        Dim CalculatedDisplayValue As String = String.Empty
        Dim CV As String = String.Empty
        Dim wi As New WindowInfo_WNAIV536(W)
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Same caching pattern: once the not-set flag is cleared here, the three later guards in
        ' this method skip CustomCondition.
        If wi.CFNotSet_A13I496Cfx Then
            wi.CF_A13I496Cfx = CustomCondition("A13I496Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I496Cfx = False
        End If
        If Not wi.CF_A13I496Cfx Then
            ' A lookup that returns an empty value still counts as the result, since
            ' CalculatedDisplayValue takes CV unconditionally.
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Active Weatherstrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43876, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "Active Weatherstrip Color")
            CalculatedDisplayValue = CV
        End If
        If wi.CFNotSet_A13I496Cfx Then
            wi.CF_A13I496Cfx = CustomCondition("A13I496Cfx", New CustomBOMValueConditionParam(attributes))
            wi.CFNotSet_A13I496Cfx = False
        End If
        If wi.CF_A13I496Cfx Then
            CV = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "FX WeatherStrip Color")
            Me.AddHistoryLogEntryVirtualFunctionRule(43877, CV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "Get Other Assembly Instruction Value", "Current Assembly", "FX WeatherStrip Color")
            CalculatedDisplayValue = CV
        End If
        ' Rule 43880 uses the same question keys, sections and labels as the matching rules for
        ' instructions 533 to 535; only the instruction number passed here differs.
        R.SetMainProperties(43880, 0, 536, 0, 0, 0)
        ' If the exterior material answer is anything other than "Wood", neither override applies,
        ' and the result stays the lookup value.
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "White (#141)" Then
            If wi.CFNotSet_A13I496Cfx Then
                wi.CF_A13I496Cfx = CustomCondition("A13I496Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I496Cfx = False
            End If
            If wi.CF_A13I496Cfx Then
                CV = "W141"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43880, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W141")
            End If
        End If
        ' Second override for instruction 536; it is evaluated regardless of whether rule 43880
        ' fired, so the order of these two blocks decides precedence.
        R.SetMainProperties(43883, 0, 536, 0, 0, 0)
        If CSRuleVariableValue(R, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, wi.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(R, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionAnswer, wi.QV3_Frame_PVCMultipurposemouldingAnswer, RuleSections.Window, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" AndAlso CSRuleVariableValue(R, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, wi.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            If wi.CFNotSet_A13I496Cfx Then
                wi.CF_A13I496Cfx = CustomCondition("A13I496Cfx", New CustomBOMValueConditionParam(attributes))
                wi.CFNotSet_A13I496Cfx = False
            End If
            If wi.CF_A13I496Cfx Then
                CV = "W137"
                CalculatedDisplayValue = CV
                Me.AddHistoryLogEntryStandardValueRule(43883, CalculatedDisplayValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.DefaultValue, "W137")
            End If
        End If
        ' With the condition false, the returned value is always the active weatherstrip lookup,
        ' whatever the question answers are.
        Return CalculatedDisplayValue
    End Function
#End Region

End Class
