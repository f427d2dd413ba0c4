' Builds the instruction text for window and door parts under case 417 of a bill-of-materials rule
' set. Each function receives the current instruction value in rc. It checks rule conditions
' against question answers on winProps, or reads values through oAttributes, and either replaces
' rc (logged as Append) or concatenates onto it (logged as AppendRetVal). Every change is recorded
' by an AddHistoryLogEntry* call that gets the rule id, the updated rc and the literal or function
' that produced it. Before each conditional rule, oRule.SetMainProperties is given that rule's id
' so the condition reads that follow are tied to it. gaProps and wsProps are not read by any
' function shown.
Imports System.Data.SqlClient
Imports ZALDETIA.Debug.PerformanceProfiling
Imports ZALDETIA.Data
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Assembles a one-line grille description from seven instruction values of the current
    ''' assembly, with literal separators between them. Because the block is If True, the incoming
    ''' rc is always discarded. Example with made-up values: width 36, height 24, bar FLAT, pattern
    ''' COL, info 3W2H, exterior WHITE, interior WHITE gives GRILLS 36" x 24"  FLAT COL 3W2H
    ''' EXT:WHITE  / INT:WHITE.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R68087(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        ' Unconditional rule, so no SetMainProperties call is made here. Every step below runs in
        ' the order written, and that order is the order of the output text.
        If True Then
            sValue = "GRILLS "
            ' Plain assignment, not concatenation, so this first step sets rc and is logged as
            ' Append. Each later step adds to the text built so far and is logged as AppendRetVal.
            rc = sValue
            ' The log gets rc after the step is applied, so each history entry shows the running
            ' text up to that point, not only the piece added.
            AddHistoryLogEntryStandardValueRule(68090, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "GRILLS ")
            ' Reads the value of another instruction on the same assembly through oAttributes. The
            ' result is concatenated as returned, so an empty value leaves the label directly
            ' against the next literal, e.g. GRILLS " x.
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Grills Total Width")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68085, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Grills Total Width"})
            ' A doubled quote inside a VB string literal yields one quote character, so this piece
            ' is the character " followed by space, x, space. It serves as the inch mark after the
            ' width.
            sValue = """ x "
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68088, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, """ x ")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Grills Total Height")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68086, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Grills Total Height"})
            ' A quote character followed by two spaces, closing the height before the bar type.
            sValue = """  "
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68089, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, """  ")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Bar Type")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68101, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Bar Type"})
            sValue = " "
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68100, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, " ")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Pattern")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68091, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern"})
            sValue = " "
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68099, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, " ")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Pattern Info")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68098, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Pattern Info"})
            ' The exterior and interior colours are labelled with fixed prefixes. The interior
            ' prefix starts with two spaces and a slash, so both colours stay on one line.
            sValue = " EXT:"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68105, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, " EXT:")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Exterior Color")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68102, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Exterior Color"})
            sValue = "  / INT:"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(68104, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "  / INT:")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Interior Color")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(68103, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Grill Interior Color"})
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs five independent If blocks in sequence, not ElseIf. Each match overwrites rc, so when
    ''' several rules match, the last one wins. Example: door answer P14 and sidelite answer PS3
    ''' both match. Rule 87074 sets rc first, then rule 87079 replaces it, and the 9 x 21 9/16 text
    ''' is returned. If nothing matches, the rc passed in is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R73230(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        ' Registers rule 87074 on oRule before its condition is evaluated, so the
        ' CSRuleVariableValue reads below are attributed to this rule. The value 417 matches the
        ' case number in the function name.
        oRule.SetMainProperties(87074, 0, 0, 0, 417, 0)
        ' Matches when either the door panel answer or the sidelite panel answer is one of the two
        ' listed codes. Each comparison builds its own RuleVariable and calls CSRuleVariableValue
        ' again. OrElse short-circuits, so reads after the first match are skipped.
        If CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P14" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P14" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P3" Then
            sValue = "25-278-046-001 - 23 x 13 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87074, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-046-001 - 23 x 13 Prestige Moulding")
        End If

        oRule.SetMainProperties(87076, 0, 0, 0, 417, 0)
        ' Same pattern as the previous rule with a different pair of codes. A door answer from the
        ' first pair and a sidelite answer from this pair make both rules match, and this one
        ' overwrites rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P17" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P5" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P17" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P5" Then
            sValue = "25-278-293-001 - 23 x 21 9/16 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87076, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-293-001 - 23 x 21 9/16 Prestige Moulding")
        End If

        oRule.SetMainProperties(87077, 0, 0, 0, 417, 0)
        ' Only one code is tested here, but on either panel.
        If CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P19" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P19" Then
            sValue = "25-278-259-001 - 23 x 18 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87077, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-259-001 - 23 x 18 Prestige Moulding")
        End If

        oRule.SetMainProperties(87078, 0, 0, 0, 417, 0)
        ' This rule and the next test the sidelite answer alone. A door-panel-only configuration
        ' never reaches them.
        If CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "PS2" Then
            sValue = "25-278-087-001 - 9 x 13 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87078, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-087-001 - 9 x 13 Prestige Moulding")
        End If

        oRule.SetMainProperties(87079, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "PS3" Then
            sValue = "25-278-294-001 - 9 x 21 9/16 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87079, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-294-001 - 9 x 21 9/16 Prestige Moulding")
        End If

        ' Holds the last matched rule's text, or the caller's rc if no rule matched.
        Return rc
    End Function

    ''' <summary>
    ''' Two independent rules keyed on the same door and sidelite answers. One answer cannot equal
    ''' both P14 and P17. However, a door answer of P14 with a sidelite answer of P17 matches both
    ''' rules, and the second assignment wins.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R73232(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(87080, 0, 0, 0, 417, 0)
        ' Either panel answering P14 is enough, and OrElse stops after the first true read.
        If CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P14" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P14" Then
            sValue = "25-278-292-001 - 23 x 48 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87080, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-292-001 - 23 x 48 Prestige Moulding")
        End If

        oRule.SetMainProperties(87082, 0, 0, 0, 417, 0)
        ' Runs even if the previous rule matched, so it can replace that result.
        If CSRuleVariableValue(oRule, New RuleVariable("QV51_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV51_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Condition, "Door Panel", "Prestige Moulding Style")) = "P17" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.QuestionValue, winProps.QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P17" Then
            sValue = "25-278-050-001 - 23 x 37 Prestige Moulding"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87082, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "25-278-050-001 - 23 x 37 Prestige Moulding")
        End If

        ' Unchanged from the input when neither code appears on either panel.
        Return rc
    End Function

    ''' <summary>
    ''' Builds a frame description in three stages. First, a one-letter code from the fiberglass
    ''' manufacturer and texture answers replaces rc. Next, a frame-kit lookup result chosen by
    ''' frame height is appended. Last, the literal " Door Frame" is appended. The letter rules use
    ''' plain assignment, so the lookup and the suffix always follow either a letter code or the rc
    ''' the caller passed in.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R76092(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        ' Lookup keys, filled identically by whichever of the two height branches runs.
        Dim configA As String = ""
        Dim configB As String = ""
        Dim configC As String = ""

        oRule.SetMainProperties(76093, 0, 0, 0, 417, 0)
        ' AndAlso binds tighter than OrElse in VB. The condition therefore reads as (manufacturer
        ' matches and texture is the first listed) or (manufacturer matches and texture is the
        ' second listed), giving A for either of those two textures.
        If CSRuleVariableValue(oRule, New RuleVariable("QV46_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.QuestionValue, winProps.QV46_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) = "Rustic Knotty Adler" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV46_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.QuestionValue, winProps.QV46_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) = "Traditionnal Oak" Then
            sValue = "A"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(76093, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "A")
        End If

        oRule.SetMainProperties(76094, 0, 0, 0, 417, 0)
        ' The same manufacturer with texture Fir gives F. This cannot overlap the A rule because
        ' the texture answer differs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV46_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.QuestionValue, winProps.QV46_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) = "Fir" Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(76094, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "F")
        End If

        oRule.SetMainProperties(76095, 0, 0, 0, 417, 0)
        ' The fallback code C applies when the manufacturer matches and the texture is none of the
        ' four listed. Smooth is excluded here and gets no letter from any of these rules, so for
        ' Smooth, or for another manufacturer, rc keeps its incoming value before the lookup is
        ' appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV46_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.QuestionValue, winProps.QV46_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) <> "Fir" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) <> "Traditionnal Oak" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) <> "Rustic Knotty Adler" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionValue, winProps.QV32_UnitType_FiberglassDoorTextureAnswer, RuleSections.Condition, "Unit Type", "Fiberglass Door Texture")) <> "Smooth" Then
            sValue = "C"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(76095, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "C")
        End If

        ' Rule 76096 is registered before the height test so the lookup reads are attributed to
        ' it.
        oRule.SetMainProperties(76096, 0, 0, 0, 417, 0)

        ' This test and the one for rule 76097 are exact complements around 82.625, so for any
        ' ordinary height one lookup table is used. Example: 80 or exactly 82.625 uses table 550,
        ' and 83 uses table 551.
        If winProps.DV53_FrameHeightValue <= 82.625 Then

            ' Records the lookup identifiers and table description on oRule before the lookup keys
            ' are read in the Lookup section.
            oRule.SetLookupProperties(440, 550, "Mastergrain Frame kits - 79")

            ' The composite key is configA = iPType, then "||", then the frame thickness answer.
            ' configB = iPConf and configC = the base jamb depth answer. Example: iPType X and
            ' thickness Y give configA X||Y.
            configA = winProps.iPType
            configB = winProps.iPConf
            configC = CSRuleVariableValue(oRule, New RuleVariable("QV54_Frame_BaseJambDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV54_Frame_BaseJambDepthAnswer, RuleSections.Lookup, "Frame", "Base Jamb Depth"))
            configA = configA & "||" & CSRuleVariableValue(oRule, New RuleVariable("QV55_Frame_FrameThicknessAnswer", RuleVariableTypes.QuestionValue, winProps.QV55_Frame_FrameThicknessAnswer, RuleSections.Lookup, "Frame", "Frame Thickness"))
            ' The table id is passed as a string and matches the second argument given to
            ' SetLookupProperties.
            sValue = DataAccess.LookupAttribute(configA, configB, configC, "550")
            ' Concatenated rather than assigned, so the letter code set above stays as a prefix.
            ' For a Fir texture the result becomes F followed by the lookup value.
            rc = rc & sValue

            ' Logged as a lookup-table rule with AppendRetVal. The entry records the table
            ' description rather than the keys used.
            AddHistoryLogEntryLookupTableRule(76096, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Mastergrain Frame kits - 79")
        End If

        oRule.SetMainProperties(76097, 0, 0, 0, 417, 0)

        ' Repeats the same key construction as the other branch; only the table ids and
        ' description differ.
        If winProps.DV53_FrameHeightValue > 82.625 Then

            oRule.SetLookupProperties(441, 551, "Mastergrain Frame kits - 95")

            configA = winProps.iPType
            configB = winProps.iPConf
            configC = CSRuleVariableValue(oRule, New RuleVariable("QV54_Frame_BaseJambDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV54_Frame_BaseJambDepthAnswer, RuleSections.Lookup, "Frame", "Base Jamb Depth"))
            configA = configA & "||" & CSRuleVariableValue(oRule, New RuleVariable("QV55_Frame_FrameThicknessAnswer", RuleVariableTypes.QuestionValue, winProps.QV55_Frame_FrameThicknessAnswer, RuleSections.Lookup, "Frame", "Frame Thickness"))
            sValue = DataAccess.LookupAttribute(configA, configB, configC, "551")
            rc = rc & sValue

            AddHistoryLogEntryLookupTableRule(76097, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, "Mastergrain Frame kits - 95")
        End If

        ' Always runs, so the result ends with " Door Frame" even when no letter rule matched.
        If True Then
            sValue = " Door Frame"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(76091, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendRetVal, BomHistoryTargets.Instruction, " Door Frame")
        End If

        ' Example: same manufacturer, Fir texture, height 80 gives F, then the table 550 result,
        ' then " Door Frame".
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with the result of the custom BOM routine named in the call, passing it
    ''' oAttributes wrapped in a CustomBOMValueParam. The incoming rc is always discarded, and the
    ''' step is logged as a custom-function rule with Append.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R76128(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        If True Then
            sValue = CustomBOMValue("GetMasoniteEconomyDoorSKU", New CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(76127, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "GetMasoniteEconomyDoorSKU")
        End If

        ' Returns exactly what the custom routine produced.
        Return rc
    End Function

End Class
