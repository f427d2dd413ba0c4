' Two case-417 routines build a part instruction's text by appending fragments to the incoming
' string rc and returning the result. Every literal or looked-up fragment is followed by a history
' log entry that receives rc after that append, so the log records the text as it grows. The first
' routine builds a grille description from fixed labels and values read from the current assembly.
' The second starts from the text returned by GetWindowPartInstructionValue_Case417_S4 and then
' tests four separate rules, each of which may add a suffix. Custom-condition results are kept on
' winProps behind CFNotSet flags, so each named condition is computed once and then reused by
' later checks.
Imports System.Type
Imports WeltaRia.ProductTypes
Imports WeltaRia.PartTypes
Imports WeltaRia.LiftTypes
Imports WeltaRia.InstructionValueTypes
Imports WeltaRia.ItemTypes
Imports WeltaRia.MaterialTypes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends a grille line to rc and does not replace it, so any text the caller passed in stays
    ''' in front. The order is fixed: "Grills ", width, inch mark and " x ", height, inch mark and
    ''' space, bar type, pattern, pattern info, then exterior and interior colours. For example,
    ''' with width "24", height "36", bar type "Flat", pattern "Colonial", info "3W2H", exterior
    ''' "White" and interior "Tan", the appended text is: Grills 24" x 36" Flat Colonial 3W2H
    ''' EXT:White / INT:Tan.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56046(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, _
                                    ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, _
                                    ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        ' bDoPart is set to True and never changed, so the whole block below always runs.
        Dim bDoPart As Boolean = True

        If bDoPart Then
            sTempValue = _
                "Grills "
            ' The history call that follows is given rc after this append, so each log entry shows
            ' the running text up to that point.
            rc &= sTempValue

            'H-70615
            AddHistoryLogEntryStandardValueRule(70615, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Grills ")
            ' Reads the "Grill Total Width" instruction value of the current assembly and appends
            ' it as returned. In VB, concatenating Nothing acts like concatenating an empty
            ' string, so a missing value leaves only the surrounding literals.
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Total Width")
            rc &= sTempValue

            'H-70620
            AddHistoryLogEntryVirtualFunctionRule(70620, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Total Width"})
            ' Chr(34) is the double-quote character, used here as an inch mark after the width.
            ' The leading "" adds nothing.
            sTempValue = _
                "" & _
                Chr(34) & _
                " x "
            rc &= sTempValue

            'H-70621
            AddHistoryLogEntryStandardValueRule(70621, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "" & _
                        Chr(34) & _
                        " x ")
            ' Height is looked up the same way as width, and its inch mark and trailing space come
            ' from the next literal.
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Total Height")
            rc &= sTempValue

            'H-70622
            AddHistoryLogEntryVirtualFunctionRule(70622, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Total Height"})
            sTempValue = _
                "" & _
                Chr(34) & _
                " "
            rc &= sTempValue

            'H-70623
            AddHistoryLogEntryStandardValueRule(70623, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "" & _
                        Chr(34) & _
                        " ")
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Bar Type")
            rc &= sTempValue

            'H-70624
            AddHistoryLogEntryVirtualFunctionRule(70624, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Bar Type"})
            ' The history numbers follow no order (70631 is logged before 70630). They identify
            ' rules, not positions in the text, so do not renumber them to match the sequence.
            sTempValue = _
                " "
            rc &= sTempValue

            'H-70631
            AddHistoryLogEntryStandardValueRule(70631, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        " ")
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Pattern")
            rc &= sTempValue

            'H-70630
            AddHistoryLogEntryVirtualFunctionRule(70630, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern"})
            sTempValue = _
                " "
            rc &= sTempValue

            'H-70625
            AddHistoryLogEntryStandardValueRule(70625, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        " ")
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Pattern Info")
            rc &= sTempValue

            'H-70626
            AddHistoryLogEntryVirtualFunctionRule(70626, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern Info"})
            ' " EXT:" and " / INT:" label the two colour lookups. The colours are appended with no
            ' space after the colon.
            sTempValue = _
                " EXT:"
            rc &= sTempValue

            'H-70618
            AddHistoryLogEntryStandardValueRule(70618, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        " EXT:")
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Exterior Color")
            rc &= sTempValue

            'H-70627
            AddHistoryLogEntryVirtualFunctionRule(70627, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Exterior Color"})
            sTempValue = _
                " / INT:"
            rc &= sTempValue

            'H-70628
            AddHistoryLogEntryStandardValueRule(70628, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        " / INT:")
            sTempValue = _
                GetOtherAssemblyInstructionValue(oAttributes, _
                    "Current Assembly", "Grill Interior Color")
            rc &= sTempValue

            'H-70629
            AddHistoryLogEntryVirtualFunctionRule(70629, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Interior Color"})
        End If

        ' Returns the original rc with all grille fragments appended.
        Return rc

    End Function

    ''' <summary>
    ''' Builds on the text from the S4 routine, then evaluates four independent rules (60271, 60272,
    ''' 60574, 60281). Each rule resets bDoPart and appends its own suffix when it passes, so
    ''' several suffixes can be added in one call.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56141(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, _
                                    ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, _
                                    ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim bDoPart As Boolean = True

        If bDoPart Then
            ' S4 runs first so that its text comes before any suffix appended below.
            rc = GetWindowPartInstructionValue_Case417_S4(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        End If

        'these are the conditions which will trigger inclusion of this part in the BOM
        oRule.SetMainProperties(60271, 0, 0, 0, 417, 0)
        ' SetMainProperties loads rule 60271 into oRule before CSRuleVariableValue reads through
        ' it, so the order of these two steps matters. The test passes only for assembly 17 with
        ' part 79 whose slab-prep answer equals the literal exactly, spelling included. AndAlso
        ' skips the rule-variable lookup when the IDs do not match.
        bDoPart = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar"
        If bDoPart Then
            ' Lazy cache: "AcI621Cf" is computed only when reached and the flag is then cleared.
            ' Every later check in this method reuses the stored value instead of calling
            ' CustomCondition again.
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If
            ' The part is dropped when the custom condition is True. Both AcI621Cf and AcI621Csa
            ' must be False for the rule to pass.
            bDoPart = Not winProps.CF_AcI621Cf
        End If
        If bDoPart Then
            ' "AcI621Csa" is cached in the same way, and it is only evaluated when the ID, answer
            ' and AcI621Cf checks have already passed.
            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If
            bDoPart = Not winProps.CF_AcI621Csa
        End If
        ' The same test is tried for assembly 30, and below for 31 and 32, but only while no
        ' earlier branch has passed. The net rule is: assembly 17, 30, 31 or 32, part 79, matching
        ' answer, and neither custom condition True. For example, assembly 17 with AcI621Cf True
        ' fails here, and the later branches also fail because their assembly numbers differ.
        If Not bDoPart Then
            bDoPart = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not bDoPart Then
            bDoPart = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not bDoPart Then
            bDoPart = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        ' The suffix starts with "- " and has no leading space, so it attaches directly after
        ' whatever S4 produced.
        If bDoPart Then
            sTempValue = _
                "- PANIC BAR"
            rc &= sTempValue

            'H-60271
            AddHistoryLogEntryStandardValueRule(60271, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "- PANIC BAR")
        End If

        'these are the conditions which will trigger inclusion of this part in the BOM
        oRule.SetMainProperties(60272, 0, 0, 0, 417, 0)
        ' Rule 60272 repeats the assembly chain and custom-condition checks above, but with the
        ' answer "Prep to Recieve Door Closer and Panic Bar". Because oRule now carries rule
        ' 60272, the rule-variable lookup is made under this rule.
        bDoPart = AssemblyID = 17 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar"
        If bDoPart Then
            ' If an earlier rule already evaluated the condition, the cleared flag skips this
            ' block and the stored result is used.
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If
            bDoPart = Not winProps.CF_AcI621Cf
        End If
        If bDoPart Then
            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If
            bDoPart = Not winProps.CF_AcI621Csa
        End If
        ' This fallback to assembly 30 runs only when the assembly 17 test, including both custom
        ' conditions, did not pass.
        If Not bDoPart Then
            bDoPart = AssemblyID = 30 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not bDoPart Then
            bDoPart = AssemblyID = 31 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not bDoPart Then
            bDoPart = AssemblyID = 32 AndAlso PartID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.NoSectionType, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar"
            If bDoPart Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                bDoPart = Not winProps.CF_AcI621Cf
            End If
            If bDoPart Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                bDoPart = Not winProps.CF_AcI621Csa
            End If
        End If
        ' Appended independently of the panic-bar suffix. Whether both can appear depends only on
        ' what the two rule-variable lookups return.
        If bDoPart Then
            sTempValue = _
                "- DOOR CLOSER & PANIC BAR"
            rc &= sTempValue

            'H-60272
            AddHistoryLogEntryStandardValueRule(60272, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "- DOOR CLOSER & PANIC BAR")
        End If

        'these are the conditions which will trigger inclusion of this part in the BOM
        oRule.SetMainProperties(60574, 0, 0, 0, 417, 0)
        ' Rule 60574 ignores assembly, part and custom conditions. It passes only when the
        ' fire-rated answer equals "Yes" exactly, so "yes" or "Y" would not match.
        bDoPart = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.NoSectionType, "Unit Type", "Fire Rated Door")) = "Yes"
        If bDoPart Then
            sTempValue = _
                "- FIRE RATED"
            rc &= sTempValue

            'H-60574
            AddHistoryLogEntryStandardValueRule(60574, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "- FIRE RATED")
        End If

        'these are the conditions which will trigger inclusion of this part in the BOM
        oRule.SetMainProperties(60281, 0, 0, 0, 417, 0)
        ' Rule 60281, first branch: any product type other than Siteline with a panel height of at
        ' least 74.375. For example, 74.375 passes and 74.25 fails.
        bDoPart = winProps.iPType <> ProductTypes.Siteline AndAlso winProps.DV9_PanelHeightValue >= 74.375F
        ' The fallback is used only for Siteline. The two branches test opposite product types, so
        ' the product type alone decides which test applies.
        If Not bDoPart Then
            ' For Siteline, panel height is not checked. The hinges-on-sidelite answer must equal
            ' "Hinges on Sidelite".
            bDoPart = winProps.iPType = ProductTypes.Siteline AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_HingesonSideliteAnswer", RuleVariableTypes.Question, winProps.QV10_Hardware_HingesonSideliteAnswer, RuleSections.NoSectionType, "Hardware", "Hinges on Sidelite")) = "Hinges on Sidelite"
        End If
        ' Suffixes are joined with no separator other than their own "- ". For example, when the
        ' fire-rated and hinge rules both pass, the text ends with "- FIRE RATED- STD HINGE PREP".
        If bDoPart Then
            sTempValue = _
                "- STD HINGE PREP"
            rc &= sTempValue

            'H-60281
            AddHistoryLogEntryStandardValueRule(60281, rc, AssemblyID, InstructionID, PartID, -1, _
                        BomHistoryActions.V_Header_Value, BomHistoryTargets.PartInstruction, _
                        "- STD HINGE PREP")
        End If

        ' Returns the S4 text followed by whichever suffixes passed, in rule order 60271, 60272,
        ' 60574, 60281.
        Return rc

    End Function

End Class
