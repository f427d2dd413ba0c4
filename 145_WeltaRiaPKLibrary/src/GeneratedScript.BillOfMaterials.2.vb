' Builds instruction text for bill-of-materials lines by joining fixed "EXT:" and "INT:" labels
' with colour values read from other instructions of the current assembly. Which pieces are used
' depends on the part ID, the assembly ID and configuration answers read through winProps. Each
' function takes the running text rc by value, replaces or appends pieces, and logs every change
' as a history entry with its rule id and a ReplaceText or AddText action. The caller gets the
' built text only as the return value. Before each conditional rule, oRule.SetMainProperties is
' called with the same id that the following history entry logs, and the last function hands its
' text on to two other case-267 functions.
Imports ZALDETIA.Interface.PKData

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Window Description Functions "

    ''' <summary>
    ''' Builds a frame-colour label. "EXT: " always replaces the incoming rc and " / INT: " is
    ''' always appended, while the two frame colours are added only when Slab Material answers
    ''' "Fiberglass". Traced: a Fiberglass slab with frame colours "White" and "Bronze" gives "EXT:
    ''' White / INT: Bronze", and any other slab material gives the bare labels "EXT:  / INT: ".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R77030(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, _
                                ByVal rc As String, ByVal oRule As BOMRule, _
                                ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, _
                                ByVal oAttributes As BOMLookupRoutineAttributes _
                                ) As String
        Dim sVal As String = String.Empty
        ' The condition is the constant True, so this block runs on every call and discards
        ' whatever text the caller passed in rc. That is why the history entry uses ReplaceText
        ' rather than AddText.
        If True Then
            sVal = "EXT: "
            rc = sVal
            ' This is logged before any SetMainProperties call in this function, so at this point
            ' oRule still holds whatever the caller left in it.
            AddHistoryLogEntryStandardValueRule(77029, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceText, BomHistoryTargets.Instruction, "EXT: ")
        End If
        ' Loads this rule's id into oRule before its condition reads a variable through it,
        ' keeping oRule in step with the id logged below.
        oRule.SetMainProperties(77031, 0, 0, 271, 267, 0)
        ' The answer is compared by exact string equality. Any other answer, including an
        ' unanswered one, skips the colour and leaves "EXT: " with nothing after it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            ' The colour is read from another instruction of the same assembly, by instruction
            ' name. It is appended exactly as returned, with no separator added here.
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(77031, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If
        If True Then
            ' The separator and interior label are appended unconditionally, so the "/ INT:" part
            ' appears even when neither colour was added.
            sVal = " / INT: "
            rc = rc & sVal
            AddHistoryLogEntryStandardValueRule(77032, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, " / INT: ")
        End If
        ' Repeats the Fiberglass test under rule 77033, so the answer is fetched a second time
        ' rather than reused from rule 77031.
        oRule.SetMainProperties(77033, 0, 0, 271, 267, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(77033, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")
        End If
        ' rc is a ByVal copy, so the caller sees the built text only through this return value.
        Return rc
    End Function

    ''' <summary>
    ''' Follows the frame-colour function above but reads the exterior and interior door colours.
    ''' The literal labels are logged as rules 61586 and 61587, and the Fiberglass-gated colours as
    ''' rules 50381 and 61589. Example: Fiberglass with door colours "Red" and "White" yields "EXT:
    ''' Red / INT: White".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R61585(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer,
                                ByVal rc As String, ByVal oRule As BOMRule,
                                ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267,
                                ByVal oAttributes As BOMLookupRoutineAttributes
                                ) As String
        Dim sVal As String = String.Empty
        ' An unconditional replace, so nothing passed in by the caller survives into the result.
        If True Then
            sVal = "EXT: "
            rc = sVal
            AddHistoryLogEntryStandardValueRule(61586, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceText, BomHistoryTargets.Instruction, "EXT: ")
        End If
        ' Rule 50381 adds the exterior door colour only for a Fiberglass slab, and it only appends
        ' to the label already set.
        oRule.SetMainProperties(50381, 0, 0, 271, 267, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(50381, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")
        End If
        If True Then
            sVal = " / INT: "
            rc = rc & sVal
            AddHistoryLogEntryStandardValueRule(61587, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, " / INT: ")
        End If
        ' Uses the same Fiberglass test for the interior door colour. For a Steel slab the whole
        ' function returns "EXT:  / INT: ".
        oRule.SetMainProperties(61589, 0, 0, 271, 267, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Door Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(61589, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Door Color")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Assembles the exterior/interior colour label from the part ID, the assembly ID and the door
    ''' panel, slab material, fiberglass painting and direct-set sidelite answers. Part 337 follows
    ''' the Decorative Shelf answer: an exterior-only shelf gives only the EXT side, an
    ''' interior-only shelf gives only the INT side, and both shelves give both. Rules run strictly
    ''' in order, and a later ReplaceText discards everything built before it.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R56212(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, _
                         ByVal rc As String, ByVal oRule As BOMRule, _
                         ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, _
                         ByVal oAttributes As BOMLookupRoutineAttributes _
                         ) As String
        Dim sVal As String = String.Empty
        oRule.SetMainProperties(51959, 0, 0, 271, 267, 0)
        ' The EXT label replaces rc for every part except 337, and for 337 only when the shelf
        ' answer includes the exterior. For part 337 with an interior-only shelf, this block is
        ' skipped and the caller's rc stays in place until rule 57669 replaces it.
        If _
                 PartID <> 337 _
                 OrElse _
                 (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior Decorative Shelf") _
                 OrElse _
                 (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior And Interior Decorative Shelves") _
                 Then
            sVal = "EXT: "
            rc = sVal
            AddHistoryLogEntryStandardValueRule(51959, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceText, BomHistoryTargets.Instruction, "EXT: ")
        End If
        oRule.SetMainProperties(61588, 0, 0, 271, 267, 0)
        ' The exterior door colour is appended for parts other than 337, 341 and 29 outside
        ' assembly 122, and for 337 when the shelf is exterior or both. For 341 and 29 it needs a
        ' Fiberglass slab whose exterior painting answer is "Paint", and part 29 also takes it on
        ' a Steel slab. The 341 and 29 clauses do not test AssemblyID, so they can match inside
        ' assembly 122. Example: part 29, Fiberglass, painting "Stain" appends nothing here.
        If _
                    (AssemblyID <> 122 _
                    AndAlso _
                    PartID <> 337 _
                    AndAlso _
                    PartID <> 341 _
                    AndAlso _
                    PartID <> 29) _
                    OrElse _
                    (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior Decorative Shelf") _
                    OrElse _
                    (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior And Interior Decorative Shelves") _
                    OrElse _
                    (PartID = 341 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.None, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint") _
                    OrElse _
                    (PartID = 29 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.None, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint") _
                    OrElse _
                    (PartID = 29 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Steel") _
            Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(61588, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")
        End If
        oRule.SetMainProperties(61408, 0, 0, 271, 267, 0)
        ' Assembly 122 appends the exterior kick panel colour when the sidelite answer is none of
        ' "Unanswered", "Steel Sidelite", "PVC Direct Set" or "Full Lite". AndAlso stops at the
        ' first failing test, so the answer is fetched up to four times.
        If _
                  AssemblyID = 122 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Full Lite" _
          Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Kick Panel Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(61408, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Kick Panel Color")
        End If
        oRule.SetMainProperties(57668, 0, 0, 271, 267, 0)
        ' The separator and INT label are added for every part except 337, and for 337 only with
        ' both shelves. The separator " /  " ends in two spaces before "INT: ", so the text reads
        ' "EXT: x /  INT: y", unlike the single-space " / INT: " used above.
        If _
                    PartID <> 337 _
                    OrElse _
                    (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior And Interior Decorative Shelves") _
            Then
            sVal = " /  "
            rc = rc & sVal
            AddHistoryLogEntryStandardValueRule(57668, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, " /  ")
            ' The INT label is logged as its own rule 51954, so oRule is switched inside the block
            ' between the two appends.
            oRule.SetMainProperties(51954, 0, 0, 271, 267, 0)
            sVal = "INT: "
            rc = rc & sVal
            AddHistoryLogEntryStandardValueRule(51954, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "INT: ")
        End If
        oRule.SetMainProperties(57669, 0, 0, 271, 267, 0)
        ' For part 337 with only an interior shelf, rc is replaced by "INT: ". This drops
        ' everything built earlier or passed in, including an exterior kick panel colour appended
        ' for assembly 122.
        If _
                  PartID = 337 _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Interior Decorative Shelf" _
                  Then
            sVal = "INT: "
            rc = sVal
            AddHistoryLogEntryStandardValueRule(57669, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceText, BomHistoryTargets.Instruction, "INT: ")
        End If
        oRule.SetMainProperties(50389, 0, 0, 271, 267, 0)
        ' Follows the same pattern as rule 61588, using the interior painting answer, except that
        ' part 271 is also excluded from the first clause. Traced outside assembly 122: part 337
        ' with "Interior Decorative Shelf" and interior colour "Oak" ends as "INT: Oak". With
        ' "Exterior Decorative Shelf" and exterior colour "Red" it returns "EXT: Red", because the
        ' separator and interior colour are both skipped.
        If _
                    (AssemblyID <> 122 _
                    AndAlso _
                    PartID <> 337 _
                    AndAlso _
                    PartID <> 341 _
                    AndAlso _
                    PartID <> 29 _
                    AndAlso _
                    PartID <> 271) _
                    OrElse _
                    (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Interior Decorative Shelf") _
                    OrElse _
                    (PartID = 337 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.Answer, winProps.QV24_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) = "Exterior And Interior Decorative Shelves") _
                    OrElse _
                    (PartID = 341 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.None, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint") _
                    OrElse _
                    (PartID = 29 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.None, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint") _
                    OrElse _
                    (PartID = 29 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Steel") _
            Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Door Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(50389, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Door Color")
        End If
        oRule.SetMainProperties(61409, 0, 0, 271, 267, 0)
        ' The assembly 122 counterpart of rule 61408: it appends the interior kick panel colour
        ' under the same four-value exclusion.
        If _
                  AssemblyID = 122 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" _
                  AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV26_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV26_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Full Lite" _
          Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Kick Panel Color")
            rc = rc & sVal
            AddHistoryLogEntryVirtualFunctionRule(61409, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Kick Panel Color")
        End If
        ' Traced for a part other than 337, 341 and 29 in assembly 122 with an accepted sidelite
        ' answer: both door-colour rules fail, so the result is "EXT: " + exterior kick panel
        ' colour + " /  INT: " + interior kick panel colour.
        Return rc
    End Function


    ''' <summary>
    ''' rc is first replaced with the current assembly's Sweep Color instruction value. A Fiberglass
    ''' slab then passes that text to the R76014 function, and a Steel slab passes it to the R76024
    ''' function. For any other slab material, the function returns the sweep colour unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R74000(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer,
                             ByVal rc As String, ByVal oRule As BOMRule,
                             ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267,
                             ByVal oAttributes As BOMLookupRoutineAttributes
                             ) As String
        Dim sVal As String = String.Empty
        ' Always runs, so the caller's rc is replaced by the sweep colour before either slab
        ' check.
        If True Then
            sVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sweep Color")
            rc = sVal
            AddHistoryLogEntryVirtualFunctionRule(73999, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceText, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Sweep Color")
        End If
        ' Unlike the rules above, only the id is non-zero here, and a matching rule hands off to
        ' another function instead of appending text itself.
        oRule.SetMainProperties(76014, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            ' The called function receives the current rc, and its return value replaces rc
            ' completely. Whether the sweep colour is still present afterwards depends on that
            ' function's result.
            rc = GetWindowPartInstructionValue_Case267_R76014(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        oRule.SetMainProperties(76024, 0, 0, 0, 0, 0)
        ' Tests the same slab material answer again, this time against "Steel". If it matches, the
        ' text passed on is whatever the Fiberglass branch left, or the plain sweep colour when
        ' that branch did not run.
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Steel" Then
            rc = GetWindowPartInstructionValue_Case267_R76024(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' The result is either the sweep colour alone or the text returned by a delegated
        ' function, never a concatenation made in this function.
        Return rc
    End Function

#End Region

End Class
