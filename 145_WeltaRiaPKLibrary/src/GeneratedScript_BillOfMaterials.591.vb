' Builds one line of glass description text for a bill-of-materials part by joining instruction
' values read from the current assembly, such as glass width and height, thickness, glazing
' method, shape, facing, name, energy, strength and grille details. Answers to the door and
' sidelite panel questions, read through CSRuleVariableValue, decide which pieces are added,
' together with the product type and numeric fields on winProps and gaProps. After each change to
' the text, a history entry records a rule id and the text built so far. Before each rule group,
' oRule.SetMainProperties is called so that its first identifier matches the id that group logs.
' Two custom conditions are computed at most once per winProps and cached on it, and the last
' group can discard everything built and return a cover thermo description instead.
Option Strict Off
Option Explicit On

Imports WeltaRia.Module_Debug
Imports WeltaRia.DataInterface
Imports WeltaRia.Interface
Imports WeltaRia.ProductTypes
Imports WeltaRia.Objects
Imports WeltaRia.DataRelationships
Imports System.IO.Compression
Imports System.Windows.Forms
Imports WeltaRia.ResourceLoader
Imports System.Data.Odbc
Imports ZALDETIA.ParadigmEngine


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Rule Implementation: 417-R-85183 "
    ''' <summary>
    ''' The result is built in rc, which is passed ByVal, so the caller's string is never changed.
    ''' The incoming value is discarded because the first block assigns rather than appends. The
    ''' blocks below run in the same order as the pieces appear in the output, so moving a block
    ''' changes the description. For example, a non-vented part with width 22, height 36 and
    ''' thickness 1 starts as 22" x 36" x 1" before the glazing method.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R85183(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
        ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV417, _
        ByVal winProps As WindowInfo_WNPIV417, _
        ByVal wsProps As WindowSetInfo_WNPIV417, _
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' b starts True, so the opening width-by-height block always runs; later blocks reuse b
        ' for their own conditions.
        Dim sReturn = String.Empty
        Dim b As Boolean = True

        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            ' This is an assignment, not an append, so whatever rc held on entry is dropped. That
            ' is why this history entry is logged as Evaluate, while the later appends are logged
            ' as Value.
            rc = sReturn
            ' Each history call passes the rule id, the running text, the assembly, instruction
            ' and part ids, -1, an action and a target, then the source label and its arguments,
            ' so the log shows how rc grew step by step.
            Me.AddHistoryLogEntryVirtualFunctionRule(26212, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Evaluate, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Width"})
            ' The four quote characters produce one double-quote, so this adds an inch mark
            ' followed by " x ", turning 22 into 22" x.
            rc += """" & " x "
            Me.AddHistoryLogEntryStandardValueRule(48338, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, """" & " x ")

            ' The height is appended right after the " x " separator with no unit mark; only the
            ' non-vent block below adds one.
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48337, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Height"})

        End If
        ' Sets the rule identifiers on oRule before the vent checks read variables through it. The
        ' first argument is the same id the block below logs when it appends.
        oRule.SetMainProperties(48340, 0, 0, 215, 417, 0)
        ' b is True when the door glazing method answer is empty or does not contain "vent" in any
        ' letter case; only a non-empty answer containing it makes b False.
        b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

        If b Then
            ' This is only reached when the door check passed, so b ends True only if neither the
            ' door nor the sidelite glazing method mentions vent.
            b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If
        If b Then
            ' In the non-vent case this closes the height with an inch mark before the thickness.
            ' When either panel is vented, the height gets no mark and no thickness follows: 22" x
            ' 36 versus 22" x 36" x 1" with a trailing space.
            rc += """" & " x "
            Me.AddHistoryLogEntryStandardValueRule(48340, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, """" & " x ")
            oRule.SetMainProperties(48339, 0, 0, 215, 417, 0)
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Thermo Thickness")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48339, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Thermo Thickness"})

            ' The inch mark and space after the thickness separate it from the glazing method
            ' appended next, which adds no leading space of its own.
            oRule.SetMainProperties(12232, 0, 0, 215, 417, 0)
            rc += """" & " "
            Me.AddHistoryLogEntryStandardValueRule(12232, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, """" & " ")
        End If

        oRule.SetMainProperties(62748, 0, 0, 215, 417, 0)

        ' This is the same two-panel vent test as above; the lowercase "vent" makes no difference
        ' because the comparison ignores case.
        b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

        If b Then
            b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If
        ' The Glass Glazing Method is added only for non-vented glass, directly after the
        ' thickness text.
        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Glazing Method")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(62748, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Glazing Method"})
        End If

        oRule.SetMainProperties(62749, 0, 0, 215, 417, 0)
        ' The vent test is run a third time to add the space after the glazing method; with the
        ' same answers it selects the same case as the two blocks above.
        b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

        If b Then
            b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If
        If b Then
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(62749, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
        End If

        ' The shape is added only for part 215, and only when the AcI578Crectangle condition is
        ' False. Because PartID is tested first, that custom condition is never evaluated for
        ' other parts.
        b = (PartID = 215)
        If b Then
            ' This is evaluated lazily. The CFNotSet flag marks that the cached result on winProps
            ' is not yet filled, so CustomCondition runs once, and later passes through here with
            ' the same winProps reuse CF_AcI578Crectangle.
            If winProps.CFNotSet_AcI578Crectangle Then
                winProps.CF_AcI578Crectangle = Me.CustomCondition("AcI578Crectangle", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI578Crectangle = False
            End If
            ' b becomes the inverse of the cached condition, so a True rectangle check suppresses
            ' the shape.
            b = Not winProps.CF_AcI578Crectangle
        End If
        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Shape")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48341, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Shape"})
        End If
        ' This uses the same caching pattern as the rectangle check, but it is evaluated for every
        ' part.
        If winProps.CFNotSet_IsWindowFacingVisible Then
            winProps.CF_IsWindowFacingVisible = Me.CustomCondition("IsWindowFacingVisible", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsWindowFacingVisible = False
        End If

        ' When the facing is visible, the text gets " FACING " plus whatever the GetWindowFacing
        ' custom value returns; otherwise nothing is added here.
        If winProps.CF_IsWindowFacingVisible Then
            rc += " FACING "
            Me.AddHistoryLogEntryStandardValueRule(73403, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " FACING ")

            ' This is logged as a custom function entry rather than a virtual function entry,
            ' because the value comes from CustomBOMValue instead of an instruction lookup.
            sReturn = Me.CustomBOMValue("GetWindowFacing", New CustomBOMValueParam(oAttributes))
            rc += sReturn
            Me.AddHistoryLogEntryCustomFunctionRule(80278, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "GetWindowFacing")

        End If
        ' This block is unconditional: the glass name is always added with a single space on each
        ' side, so it appears in every description unless the last block replaces the whole text.
        b = True
        If b Then
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(48437, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Name")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(12235, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Name"})
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(49701, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
        End If
        ' The energy value and its trailing space follow the same non-vent rule for both panels as
        ' the thickness.
        oRule.SetMainProperties(60610, 0, 0, 215, 417, 0)

        b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

        If b Then
            b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If

        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Energetic")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(60610, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Energetic"})

            oRule.SetMainProperties(60611, 0, 0, 215, 417, 0)
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(60611, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
        End If
        oRule.SetMainProperties(49700, 0, 0, 215, 417, 0)

        ' Glass strength has two alternative routes. For non-slider products, b holds when the
        ' door glazing method lacks vent and the door glass strength answer is non-empty and ends
        ' in "ed", ignoring case, as a value like Tempered would.
        b = Not ((winProps.iPType = WeltaRia.ProductTypes.Slider) OrElse _
            ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
        If b Then
            b = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV27_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Expression, winProps.QV27_DoorPanel_StandardGlassStrengthAnswer, RuleSections.Undefined, "Door Panel", "Standard Glass Strength")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV27_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Expression, winProps.QV27_DoorPanel_StandardGlassStrengthAnswer, RuleSections.Undefined, "Door Panel", "Standard Glass Strength")).EndsWith("ed", System.StringComparison.InvariantCultureIgnoreCase)
        End If

        ' This is reached only when the door route failed. For slider products, the sidelite
        ' questions are used instead: the sidelite glazing method must lack vent and the sidelite
        ' strength must end in "ed". For non-sliders, the first test makes b False, so nothing is
        ' added.
        If Not (b) Then
            b = Not ((winProps.iPType <> WeltaRia.ProductTypes.Slider) OrElse _
                ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
            If b Then
                b = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Expression, winProps.QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glass Strength")))) AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Expression, winProps.QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glass Strength")).EndsWith("ed", System.StringComparison.InvariantCultureIgnoreCase)
            End If
        End If

        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Strength")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(49700, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Strength"})
        End If

        ' Grille text is added when iGPI is neither 0 nor 100. The same two-value test is repeated
        ' in three later blocks, so changing it here alone would put the separator and the GRILLS
        ' suffix out of step with the grille details.
        b = Not (winProps.iGPI = 0)

        If b Then
            b = (winProps.iGPI <> 100)
        End If
        ' This produces " w/ <bar type> EXT: <exterior> INT: <interior> <pattern> <pattern info>",
        ' with each value looked up from the current assembly and logged under its own id. oRule
        ' is not reset here and still carries the identifiers set for the strength group.
        If b Then
            rc += " w/ "
            Me.AddHistoryLogEntryStandardValueRule(12238, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " w/ ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Bar Type")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48436, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Bar Type"})
            rc += " EXT: "
            Me.AddHistoryLogEntryStandardValueRule(48438, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " EXT: ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Exterior Color")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48441, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Exterior Color"})
            rc += " INT: "
            Me.AddHistoryLogEntryStandardValueRule(48442, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " INT: ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Interior Color")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48444, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Interior Color"})
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(48445, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Pattern")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48434, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern"})
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(48439, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Pattern Info")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(48432, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern Info"})
        End If

        ' The fourth identifier is 0 here, unlike the 215 used by the earlier groups.
        oRule.SetMainProperties(74687, 0, 0, 0, 417, 0)
        ' These door answers are compared with = against exact texts, unlike the vent and strength
        ' tests, which ignore case explicitly. The suffix needs the family "Standard Complete
        ' Line" and the glazing method "Double Sealed Unit".
        b = (CSRuleVariableValue(oRule, New RuleVariable("QV21_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Expression, winProps.QV21_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Undefined, "Door Panel", "Door Glass Family")) = "Standard Complete Line") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit")
        If b Then
            ' The glass size must also be exactly "22 x 9" for the MURANO suffix.
            b = (CSRuleVariableValue(oRule, New RuleVariable("QV29_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Expression, winProps.QV29_DoorPanel_GlassSizeAnswer, RuleSections.Undefined, "Door Panel", "Glass Size")) = "22 x 9")
        End If

        If b Then
            ' Any iGPI other than 10 passes, including 0 and 100, which suppress the grille text.
            b = (winProps.iGPI <> 10)
        End If
        If b Then
            rc += " (MURANO)"
            Me.AddHistoryLogEntryStandardValueRule(74687, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " (MURANO)")
        End If

        ' Adds the space between the grille pattern info and the base color or GRILLS suffix,
        ' under the same iGPI test as the grille block.
        b = Not (winProps.iGPI = 0)

        If b Then
            b = (winProps.iGPI <> 100)
        End If
        If b Then
            rc += " "
            Me.AddHistoryLogEntryStandardValueRule(72680, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " ")
        End If

        ' The base color is added only when iGAI is 4 and a grille is present.
        b = (gaProps.iGAI = 4)
        If b Then
            b = Not (winProps.iGPI = 0)
        End If
        If b Then
            b = (winProps.iGPI <> 100)
        End If
        If b Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Base Color")
            rc += sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(72681, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Base Color"})
        End If

        ' Closes the grille text, for example " w/ ... <pattern info> <base color> GRILLS" when
        ' iGAI is 4.
        b = Not (winProps.iGPI = 0)
        If b Then
            b = (winProps.iGPI <> 100)
        End If
        If b Then
            rc += " GRILLS"
            Me.AddHistoryLogEntryStandardValueRule(48446, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Value, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, " GRILLS")
        End If

        ' In this last group, when the conditions hold, everything built above is replaced rather
        ' than extended.
        oRule.SetMainProperties(54556, 0, 0, 0, 417, 0)
        ' This is the door route, which applies only to non-slider products. The door glass family
        ' must equal "Standard Complete Line" and the door glazing method must not mention vent.
        b = Not ((winProps.iPType = WeltaRia.ProductTypes.Slider) OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV21_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Expression, winProps.QV21_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Undefined, "Door Panel", "Door Glass Family")) <> "Standard Complete Line"))
        If b Then
            b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV25_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV25_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If
        If b Then
            ' The door glazing type must also differ from "Custom Door Glass" for the door route
            ' to hold.
            b = (CSRuleVariableValue(oRule, New RuleVariable("QV22_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.Expression, winProps.QV22_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Undefined, "Door Panel", "Standard Glazing Type")) <> "Custom Door Glass")
        End If

        If Not (b) Then
            ' This is the slider route, checked only if the door route failed, and it applies the
            ' same three tests to the sidelite answers. For non-sliders, the first test makes b
            ' False, so the text built above is kept.
            b = Not ((winProps.iPType <> WeltaRia.ProductTypes.Slider) OrElse _
                (CSRuleVariableValue(oRule, New RuleVariable("QV23_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Expression, winProps.QV23_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Complete Line"))
            If b Then
                b = Not ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")))) AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Expression, winProps.QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            End If
            If b Then
                ' The compared literal ends with a space, so only a type answer equal to that
                ' exact text, including the space, excludes the replacement.
                b = (CSRuleVariableValue(oRule, New RuleVariable("QV24_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.Expression, winProps.QV24_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.Undefined, "Sidelite Panel", "Sidelite Standard Glazing Type")) <> "Custom Sidelite Glass ")
            End If
        End If

        If b Then
            sReturn = Me.CustomBOMValue("GetCoverThermoDescription", New CustomBOMValueParam(oAttributes))
            ' This is a plain assignment, so the size, name, strength and grille text are all
            ' dropped, and the log entry is marked Evaluate, like the first assignment.
            rc = sReturn
            Me.AddHistoryLogEntryCustomFunctionRule(54556, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Evaluate, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.SubAssembly, "GetCoverThermoDescription")
        End If
        ' Returns the local rc. If GetCoverThermoDescription ran, the result is only its text;
        ' otherwise it is the concatenated description.
        Return rc
    End Function
#End Region

End Class
