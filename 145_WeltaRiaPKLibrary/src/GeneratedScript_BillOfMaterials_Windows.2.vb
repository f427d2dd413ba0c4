' Computes the string value of one bill-of-materials instruction for a single window part by
' running a fixed sequence of rules, starting from the constant "No". Each rule tests PartID,
' AssemblyID, the product's answers read through CSRuleVariableValue, or named custom conditions.
' On a match, the rule replaces the working result with another instruction's value fetched
' through GetOtherAssemblyInstructionValue, or with a constant. Some rules instead hand the
' working result to a numbered helper, whose return becomes the new result. The rules run one
' after another with no early exit, so when several match, the last one decides the value. One
' rule object, one lookup-attributes object and two answer wrappers are built once and shared by
' every rule and helper, and each change to the result is written to the history log.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Windows: Code to instantiate appropriate rulevariables for the various checks
    ''' which lead to one of the values being returned.
    ''' This is the specific CASE function that handles that instruction.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim GrilleAppInfoTypeVar As GrilleAppInfo_WNPIV267
        Dim oBOMLookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oBOMRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        ' sReturnValue is the working result carried through every rule below. A matching rule
        ' either overwrites it or passes it to a helper whose return replaces it, so what remains
        ' at the end is whatever the last matching rule left.
        Dim sReturnValue As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' The wrapping and the grille app both come from the same source window. The rule object
        ' and both wrappers built below therefore read their answers from one consistent set of
        ' objects.
        oWrapping = oWindow.ParentWrapping
        '  Aperture Var: GrilleApp
        oGrilleApp = oWindow.Grilleapp
        ' A single BOMRule is reused for every rule in this function. SetMainProperties is called
        ' again before each rule that reads rule variables. Blocks without such a call, and the
        ' helpers they invoke, therefore see whatever properties the most recent call left on it.
        oBOMRule = New NonCS_BillOfMaterials.BOMRule()
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp
        Dim sRuleValue As String = String.Empty
        '  GrilleAppAttributes derived class, for Aperture-specific Case statement variable ApertureAttributeInfo
        GrilleAppInfoTypeVar = New GrilleAppInfo_WNPIV267(oGrilleApp)
        Dim bNewRuleLogic As Boolean
        '  WindowAttributes derived class, for Window-specific Case statement variable ProductAttributeInfo
        Dim PTInfoTypeVar As WindowInfo_WNPIV267 = New WindowInfo_WNPIV267(oWindow)
        ' The lookup attributes tie AssemblyID and PartID to the source window.
        ' GetOtherAssemblyInstructionValue uses them to read another instruction's value, either
        ' from "Current Assembly" or from the assembly labelled "Mullion 1".
        oBOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        ' bCustomCondition collects the outcome of the chain of named custom conditions below.
        ' That outcome decides whether the FX weather strip color rule applies.
        Dim bCustomCondition As Boolean

        'Check the New Rule Toggle
        bNewRuleLogic = True
        ' bNewRuleLogic is set to True on the line above, so this block always runs and seeds the
        ' result with "No". A call whose part, assembly and answers match none of the later rules
        ' therefore returns "No".
        If bNewRuleLogic Then
            sRuleValue = "No"
            sReturnValue = sRuleValue
            ' Every change to the result is logged with the value after the change, the assembly,
            ' instruction and part IDs, and whether a constant was assigned or text was
            ' concatenated. When a rule calls SetMainProperties, its first argument is the same
            ' number as the one logged here.
            Me.AddHistoryLogEntryStandardValueRule(9369, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "No")
        End If

        '  Starting node of the rule tree
        If PartID = 94 OrElse PartID = 198 OrElse PartID = 382 OrElse PartID = 383 OrElse PartID = 384 OrElse _
            (AssemblyID <> 29 AndAlso _
                AssemblyID <> 48 AndAlso _
                AssemblyID <> 49 AndAlso _
                PartID = 148) OrElse _
            (AssemblyID <> 49 AndAlso _
                AssemblyID <> 29 AndAlso _
                AssemblyID <> 48 AndAlso _
                PartID = 150) OrElse _
            PartID = 210 OrElse _
            PartID = 280 OrElse _
            PartID = 339 OrElse _
            PartID = 89 OrElse _
            PartID = 179 OrElse _
            PartID = 194 OrElse _
            PartID = 278 OrElse _
            PartID = 277 Then
            ' PartIDs 148 and 150 reach this branch only when AssemblyID is not 29, 48 or 49;
            ' those three assemblies are handled by the interior post rule further down. For
            ' example, PartID 148 in AssemblyID 29 skips this branch and stays "No" unless that
            ' later rule matches. PartIDs 277 and 278 take the interior frame color here, but the
            ' interior post rule can still replace it.
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Interior Frame Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50396, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")
        End If

        ' These parts take the current assembly's exterior frame color. None of them is in the
        ' interior frame list above, so the two blocks never both match the same part.
        If PartID = 40 OrElse _
            PartID = 10 OrElse _
            PartID = 128 OrElse _
            PartID = 244 OrElse _
            PartID = 40 OrElse _
            PartID = 203 OrElse _
            PartID = 279 OrElse _
            PartID = 217 OrElse _
            PartID = 557 OrElse _
            PartID = 558 Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Exterior Frame Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50357, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        ' The stopper color rule reads the Exterior Frame Material answer, so the shared rule
        ' object is set up for it before the answer is read.
        oBOMRule.SetMainProperties(50367, 0, 0, 243, 267, 0)
        ' Parts 242, 243, 249, 250 and 251 take the stopper color only when the exterior frame
        ' material is neither "PVC" nor "Aluminum Capped Outside". The next rule can still
        ' override it for the same parts.
        If (PartID = 242 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "PVC" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside") OrElse _
            (PartID = 249 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "PVC" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside") OrElse _
            (PartID = 250 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "PVC" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside") OrElse _
            (PartID = 251 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "PVC" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside") OrElse _
            (PartID = 243 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "PVC" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside") Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Exterior Frame Stopper Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50367, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Stopper Color")
        End If

        ' The same five parts are tested again below against "Wood", so the order of these two
        ' rules decides which color wins.
        oBOMRule.SetMainProperties(66159, 0, 0, 243, 267, 0)
        ' Trace for part 243. If the material is "PVC", only this rule matches, giving the
        ' exterior frame color. If it is "Wood", only the stopper rule above matches, giving the
        ' stopper color. For any other answer, such as "Unanswered", both rules match and this
        ' later one wins, giving the exterior frame color.
        If (PartID = 242 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Wood") OrElse _
            (PartID = 249 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Wood") OrElse _
            (PartID = 250 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Wood") OrElse _
            (PartID = 251 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Wood") OrElse _
            (PartID = 243 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV2_Frame_ExteriorFrameMaterialAnswer, Nothing, "Frame", "Exterior Frame Material")) <> "Wood") Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Exterior Frame Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(66159, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        oBOMRule.SetMainProperties(84813, 0, 0, 0, 0, 0)
        ' This rule has no PartID test. Any part is sent to the R84813 helper whenever the PVC
        ' Multipurpose moulding answer equals "Aluminum Capping Clip".
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV3_Frame_PVCMultipurposemouldingAnswer, Nothing, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip" Then
            ' Each helper receives the current result together with the shared rule, wrappers and
            ' lookup attributes, and its return value becomes the new result. The helper calls
            ' below follow this same pattern.
            sReturnValue = GetWindowPartInstructionValue_Case267_R84813(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        ' Part 333 first takes the current assembly's exterior post color. The mulling rule right
        ' after this can replace it.
        If PartID = 333 Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Exterior Post Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(58482, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Post Color")
        End If

        oBOMRule.SetMainProperties(60373, 0, 0, 0, 267, 0)
        ' For part 333 with "Box to Box - Modular" mulling, the exterior frame color overrides the
        ' post color set just above, because this rule runs later.
        If PartID = 333 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV10_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV10_UnitType_MullingConstructionMethodAnswer, Nothing, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Exterior Frame Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(60373, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        If PartID = 109 OrElse _
            PartID = 110 OrElse _
            PartID = 95 OrElse _
            PartID = 372 OrElse _
            PartID = 373 Then
            ' Parts 95, 109, 110, 372 and 373 are handed to the R65997 helper. The rule object
            ' still carries the properties set for the mulling rule above.
            sReturnValue = GetWindowPartInstructionValue_Case267_R65997(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 267 OrElse _
            PartID = 268 OrElse _
            PartID = 269 OrElse _
            PartID = 374 OrElse _
            PartID = 375 Then
            ' Parts 267, 268, 269, 374 and 375 go to the R65999 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R65999(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        ' This rule reads both Interior Frame Material and Interior Post Material through the rule
        ' object set up here.
        oBOMRule.SetMainProperties(50397, 49, 0, 150, 267, 0)
        ' Parts 54 and 338 match without further checks. Parts 148 and 150 match only in
        ' assemblies 29, 48 or 49, and only when both interior materials are answered with
        ' something other than "Wood Inside". Parts 277 and 278 need only the interior post
        ' material to meet that test. For example, part 278 with interior post material "Wood
        ' Inside" keeps the interior frame color from the first rule.
        If PartID = 54 OrElse _
            (AssemblyID = 29 AndAlso PartID = 148 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (AssemblyID = 48 AndAlso PartID = 148 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (AssemblyID = 49 AndAlso PartID = 148 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (AssemblyID = 29 AndAlso PartID = 150 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (AssemblyID = 48 AndAlso PartID = 150 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (AssemblyID = 49 AndAlso PartID = 150 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV12_Frame_InteriorFrameMaterialAnswer, Nothing, "Frame", "Interior Frame Material")) <> "Wood Inside" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (PartID = 278 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            (PartID = 277 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV13_Frame_InteriorPostMaterialAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV13_Frame_InteriorPostMaterialAnswer, Nothing, "Frame", "Interior Post Material")) <> "Wood Inside") OrElse _
            PartID = 338 Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Interior Post Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50397, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Post Color")
        End If

        If PartID = 53 OrElse _
            PartID = 111 OrElse _
            PartID = 192 Then
            ' Parts 53, 111 and 192 read the exterior post color from the "Mullion 1" assembly
            ' rather than the current one.
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Mullion 1", "Exterior Post Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50378, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Mullion 1", "Exterior Post Color")
        End If

        ' The chain starts with part 108 and its AcI493Cfx condition. Each later step runs only
        ' while the flag is still False, and only for its own PartID. So for part 108 only
        ' AcI493Cfx and the DoublehungVinyl test can set the flag. For parts 252, 253, 254, 12,
        ' 327 and 326, only their own named condition can.
        bCustomCondition = PartID = 108
        If bCustomCondition Then
            ' The CFNotSet flag guards CustomCondition, so the named condition is evaluated once
            ' for this PTInfoTypeVar and its stored CF value is reused afterwards. The flag is
            ' cleared only after the result has been stored. The same guard pattern repeats in
            ' every step below.
            If PTInfoTypeVar.CFNotSet_AcI493Cfx Then
                PTInfoTypeVar.CF_AcI493Cfx = CustomCondition("AcI493Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                PTInfoTypeVar.CFNotSet_AcI493Cfx = False
            End If
            bCustomCondition = PTInfoTypeVar.CF_AcI493Cfx
        End If

        ' This step is skipped as soon as an earlier step has produced True. The same holds for
        ' every following step in the chain.
        If bCustomCondition = False Then
            If PartID = 252 Then
                If PTInfoTypeVar.CFNotSet_AcI494Cfx Then
                    PTInfoTypeVar.CF_AcI494Cfx = CustomCondition("AcI494Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI494Cfx = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI494Cfx
            End If
        End If

        If bCustomCondition = False Then
            If PartID = 253 Then
                If PTInfoTypeVar.CFNotSet_AcI495Cfx Then
                    PTInfoTypeVar.CF_AcI495Cfx = CustomCondition("AcI495Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI495Cfx = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI495Cfx
            End If
        End If

        If bCustomCondition = False Then
            If PartID = 254 Then
                If PTInfoTypeVar.CFNotSet_AcI496Cfx Then
                    PTInfoTypeVar.CF_AcI496Cfx = CustomCondition("AcI496Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI496Cfx = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI496Cfx
            End If
        End If

        If bCustomCondition = False Then
            If PartID = 12 Then
                If PTInfoTypeVar.CFNotSet_AcI439Cfx Then
                    PTInfoTypeVar.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI439Cfx = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI439Cfx
            End If
        End If

        If bCustomCondition = False Then
            ' This is the fallback for part 108 when AcI493Cfx is false. The flag becomes True for
            ' the DoublehungVinyl product type without evaluating any custom condition.
            bCustomCondition = PartID = 108 AndAlso PTInfoTypeVar.iPType = ProductTypes.DoublehungVinyl
        End If

        If bCustomCondition = False Then
            If PartID = 327 Then
                If PTInfoTypeVar.CFNotSet_AcI532Cdsw Then
                    PTInfoTypeVar.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI532Cdsw = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI532Cdsw
            End If
        End If

        If bCustomCondition = False Then
            If PartID = 326 Then
                If PTInfoTypeVar.CFNotSet_AcI532Cwds Then
                    PTInfoTypeVar.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oBOMLookupRoutineAttributes))
                    PTInfoTypeVar.CFNotSet_AcI532Cwds = False
                End If
                bCustomCondition = PTInfoTypeVar.CF_AcI532Cwds
            End If
        End If

        ' Part 334 always takes the weather strip color. Other parts take it only when the chain
        ' above ended True. For example, part 12 with AcI439Cfx false leaves the flag False, so
        ' this rule does not change its result.
        If bCustomCondition = True OrElse _
            PartID = 334 Then
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "FX WeatherStrip Color")
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(50362, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "FX WeatherStrip Color")
        End If

        If PartID = 47 OrElse _
            PartID = 48 OrElse _
            PartID = 193 OrElse _
            PartID = 46 Then
            ' Parts 46, 47, 48 and 193 go to the R89500 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R89500(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 60 OrElse _
            PartID = 65 Then
            ' Parts 60 and 65 go to the R89504 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R89504(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        oBOMRule.SetMainProperties(77030, 0, 0, 0, 0, 0)
        ' Part 569 goes to the helper when either Stain or Paint has been answered with something
        ' other than "No". For example, Stain "No" with Paint "Unanswered" satisfies neither
        ' branch, and the result is left unchanged here.
        If (PartID = 569 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV21_ColorFinish_StainAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV21_ColorFinish_StainAnswer, Nothing, "Color / Finish", "Stain")) <> "No" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV21_ColorFinish_StainAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV21_ColorFinish_StainAnswer, Nothing, "Color / Finish", "Stain")) <> "Unanswered") OrElse _
            (PartID = 569 AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV14_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) <> "Unanswered" AndAlso _
                CSRuleVariableValue(oBOMRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV14_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) <> "No") Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R77030(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 341 Then
            ' Part 341 goes to the R61585 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R61585(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 79 OrElse _
            PartID = 266 OrElse _
            PartID = 188 OrElse _
            PartID = 271 OrElse _
            PartID = 337 OrElse _
            PartID = 556 OrElse _
            PartID = 555 Then
            ' Parts 79, 188, 266, 271, 337, 555 and 556 go to the R56212 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R56212(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 29 Then
            ' Part 29 goes to the R74000 helper, and parts 330 and 331 go to R56213 just below.
            sReturnValue = GetWindowPartInstructionValue_Case267_R74000(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 330 OrElse _
            PartID = 331 Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R56213(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 216 Then
            ' Part 216 goes to the R75480 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R75480(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 138 OrElse _
            PartID = 241 OrElse _
            PartID = 538 Then
            ' The first step assigns rather than appends, so any earlier result is discarded
            ' before the grille text is built.
            sRuleValue = "EXT: "
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryStandardValueRule(54462, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "EXT: ")
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Grill Exterior Color")
            ' The result is built as "EXT: ", then the exterior grill color, then " / INT:", then
            ' the interior grill color. Each piece is logged as a concatenation. For example,
            ' lookups of "White" and "Bronze" give "EXT: White / INT:Bronze".
            sReturnValue = sReturnValue & sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(54460, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Exterior Color")
            sRuleValue = " / INT:"
            sReturnValue = sReturnValue & sRuleValue
            Me.AddHistoryLogEntryStandardValueRule(54461, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, " / INT:")
            sRuleValue = GetOtherAssemblyInstructionValue(oBOMLookupRoutineAttributes, "Current Assembly", "Grill Interior Color")
            sReturnValue = sReturnValue & sRuleValue
            Me.AddHistoryLogEntryVirtualFunctionRule(54463, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Interior Color")
        End If

        If PartID = 138 Then
            ' Part 138 is handed to the R86874 helper with the grille text already built.
            sReturnValue = GetWindowPartInstructionValue_Case267_R86874(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        oBOMRule.SetMainProperties(86580, 0, 0, 138, 267, 0)
        ' For parts 138 and 538, any Paint Grilles answer other than "Yes" resets the result to
        ' "No", discarding the grille text built above. Part 241 is not tested here and keeps that
        ' text. The answer comes from the grille wrapper, with an empty group name.
        If (PartID = 138 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV32_ga_PaintGrillesAnswer", RuleVariableTypes.Question, GrilleAppInfoTypeVar.QV32_ga_PaintGrillesAnswer, Nothing, "", "Paint Grilles")) <> "Yes") OrElse _
            (PartID = 538 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV32_ga_PaintGrillesAnswer", RuleVariableTypes.Question, GrilleAppInfoTypeVar.QV32_ga_PaintGrillesAnswer, Nothing, "", "Paint Grilles")) <> "Yes") Then
            sRuleValue = "No"
            sReturnValue = sRuleValue
            Me.AddHistoryLogEntryStandardValueRule(86580, sReturnValue, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueConstant, NonCS_BillOfMaterials.BomHistoryTargets.ReturnValue, "No")
        End If

        If PartID = 335 Then
            ' Part 335 goes to the R57300 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R57300(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        oBOMRule.SetMainProperties(75463, 0, 0, 0, 0, 0)
        ' Part 214 goes to the helper only when the glass family is "Standard Complete Line" and
        ' the glazing method has been answered with something other than the three unit and blind
        ' options listed.
        If PartID = 214 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV38_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV38_DoorPanel_DoorGlassFamilyAnswer, Nothing, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV39_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV39_DoorPanel_StandardGlazingMethodAnswer, Nothing, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit" AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV39_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV39_DoorPanel_StandardGlazingMethodAnswer, Nothing, "Door Panel", "Standard Glazing Method")) <> "Double Sealed Unit" AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV39_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV39_DoorPanel_StandardGlazingMethodAnswer, Nothing, "Door Panel", "Standard Glazing Method")) <> "Unanswered" AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV39_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV39_DoorPanel_StandardGlazingMethodAnswer, Nothing, "Door Panel", "Standard Glazing Method")) <> "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R75463(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 215 Then
            ' Part 215 goes to the R62467 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R62467(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        ' This rule applies to every part when the base product type contains "Sliding" in any
        ' letter case. The empty-string test comes first so IndexOf is never called on Nothing.
        ' For example, "Horizontal SLIDING" matches.
        If Not String.IsNullOrEmpty(PTInfoTypeVar.sBasePType) AndAlso _
            PTInfoTypeVar.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R68173(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        If PartID = 576 Then
            ' Part 576 goes to the R86326 helper.
            sReturnValue = GetWindowPartInstructionValue_Case267_R86326(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        ' Any part of series 16 goes to the R88128 helper. Because this rule comes late, its
        ' return replaces most earlier results.
        If PTInfoTypeVar.iSeriesID = 16 Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R88128(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        oBOMRule.SetMainProperties(74403, 0, 0, 0, 0, 0)
        ' This is the final rule: assembly 220, part 567, with Paint answered with something other
        ' than "No". Nothing runs after it, so the helper's return is final for those calls.
        If AssemblyID = 220 AndAlso PartID = 567 AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV14_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) <> "Unanswered" AndAlso _
            CSRuleVariableValue(oBOMRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, PTInfoTypeVar.QV14_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) <> "No" Then
            sReturnValue = GetWindowPartInstructionValue_Case267_R74403(AssemblyID, PartID, InstructionID, sReturnValue, oBOMRule, GrilleAppInfoTypeVar, PTInfoTypeVar, oBOMLookupRoutineAttributes)
        End If

        ' Assigning to the function name sets the return value. No block exits early, so every
        ' call reaches this line after all rules have run.
        GetWindowPartInstructionValue_Case267 = sReturnValue
    End Function

End Class
