' Builds bill-of-materials instruction strings for window cases 772 and 804 by testing a window's
' question answers and adding or substituting text fragments. Each helper gets the running string
' rc by value, extends or overwrites it, and returns it, so every caller assigns the result back.
' Before most tests the shared BOMRule gets a rule id through SetMainProperties. After each
' emitted fragment a history entry records that id, the accumulated string and the fragment. Case
' 772 runs R84230, which calls R84042, which calls R84554 as the answers narrow; case 804 sets the
' default "3" and lets a series-specific helper overwrite it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Extends rc for case 772 in a fixed order: a space, the Unit assembly's "Luma Configuration
    ''' ID" value, the optional reinforcement block from R84042, " P-COUPE" for a cut handle, "
    ''' STP", and then one digit. The three digit rules split on Handle Cut and Sash Lock so that
    ''' exactly one of "4", "3" or "2" is appended. For example, a cut handle with a sash lock ends
    ''' in " P-COUPE STP3", while an uncut handle ends in " STP4".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R84230(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                                                   ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim StringTemp As String = String.Empty
        ' This block has no condition; both of its outputs are appended on every call, before any
        ' answer is tested.
        If True Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value=" " />
            '  </OUTPUT>
            '</item>
            StringTemp = " "
            ' Appending rather than assigning keeps whatever the caller already placed in rc ahead
            ' of this case's fragments.
            rc = rc + StringTemp
            ' The history entry receives rc after the append, so the log shows the accumulated
            ' string as well as the lone fragment " ".
            AddHistoryLogEntryStandardValueRule(84232, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, " ")

            '<item refid="Actions.Virtual Info">
            '  <VF CASEID="84229">
            '    <INPUTPARAMS>
            '      <PARAM value="Unit" />
            '      <PARAM value="Luma Configuration ID" />
            '    </INPUTPARAMS>
            '  </VF>
            '</item>
            StringTemp = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Luma Configuration ID")
            ' The looked-up value is appended exactly as returned, so an empty result leaves only
            ' the space from the previous step.
            rc = rc + StringTemp
            ' The entry is logged with the lookup's name and both input parameters, so a trace
            ' shows which assembly and instruction supplied the text.
            AddHistoryLogEntryVirtualFunctionRule(84229, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "Get Other Assembly Instruction Value", "Unit", "Luma Configuration ID")


        End If

        ' Rule 84042 is set on the shared oRule before its answer is read; here the third argument
        ' is 0 rather than 772.
        oRule.SetMainProperties(84042, 0, 0, 0, 0, 0)
        ' The reinforcement block runs only when the Reinforced Meeting Sash answer is neither "No
        ' Reinforcement" nor "Unanswered". Any other value, including one R84042 does not list,
        ' sends control there.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") = False _
           AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Unanswered" _
             ) = False) Then
            ' R84042 returns a new string that replaces rc, so its " VR..." fragments sit between
            ' the lookup value and " P-COUPE".
            rc = GetWindowInstructionValue_Case772_R84042(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' oRule is set again here because R84042 may have left its own rule ids on the shared
        ' object.
        oRule.SetMainProperties(84227, 0, 772, 0, 0, 0)
        ' Only the exact answer "Handle Cut" adds this fragment; rule 84347 below negates the same
        ' test to choose "4".
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_CutPanelHandleAnswer", RuleVariableTypes.MacroParameter, winProps.QV20_Hardware_CutPanelHandleAnswer, RuleSections.None, "Hardware", "Cut Panel Handle")) = "Handle Cut" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value=" P-COUPE" />
            '  </OUTPUT>
            '</item>
            StringTemp = " P-COUPE"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84227, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, " P-COUPE")

        End If

        ' This output has no condition and sits after " P-COUPE", so that fragment, when present,
        ' always comes before " STP". No SetMainProperties call comes first, so oRule still
        ' carries rule 84227 while history id 84344 is logged.
        If True Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value=" STP" />
            '  </OUTPUT>
            '</item>
            StringTemp = " STP"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84344, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, " STP")

        End If

        ' Rules 84347, 84348 and 84349 cover every combination. 84347 handles any answer other
        ' than Handle Cut, and the other two split the Handle Cut case on Sash Lock.
        oRule.SetMainProperties(84347, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_CutPanelHandleAnswer", RuleVariableTypes.MacroParameter, winProps.QV20_Hardware_CutPanelHandleAnswer, RuleSections.None, "Hardware", "Cut Panel Handle")) <> "Handle Cut" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="4" />
            '  </OUTPUT>
            '</item>
            StringTemp = "4"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84347, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "4")

        End If

        ' Handle Cut together with the Sash Lock answer "Sash Lock" yields "3".
        oRule.SetMainProperties(84348, 0, 772, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV9_Hardware_SashLockAnswer", RuleVariableTypes.MacroParameter, winProps.QV9_Hardware_SashLockAnswer, RuleSections.None, "Hardware", "Sash Lock")) = "Sash Lock" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_CutPanelHandleAnswer", RuleVariableTypes.MacroParameter, winProps.QV20_Hardware_CutPanelHandleAnswer, RuleSections.None, "Hardware", "Cut Panel Handle")) = "Handle Cut") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="3" />
            '  </OUTPUT>
            '</item>
            StringTemp = "3"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84348, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "3")

        End If

        ' Handle Cut together with any Sash Lock answer other than "Sash Lock" yields "2".
        oRule.SetMainProperties(84349, 0, 772, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV9_Hardware_SashLockAnswer", RuleVariableTypes.MacroParameter, winProps.QV9_Hardware_SashLockAnswer, RuleSections.None, "Hardware", "Sash Lock")) <> "Sash Lock" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_CutPanelHandleAnswer", RuleVariableTypes.MacroParameter, winProps.QV20_Hardware_CutPanelHandleAnswer, RuleSections.None, "Hardware", "Cut Panel Handle")) = "Handle Cut") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="2" />
            '  </OUTPUT>
            '</item>
            StringTemp = "2"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84349, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "2")

        End If

        ' The caller must assign this return value, since rc was received by value.
        Return rc
    End Function

    ''' <summary>
    ''' Builds the reinforced meeting sash part for case 772: " VR", then "-MSA" or "-MST" by
    ''' glazing method, then a "C3" or "C6" family code and a numeric suffix taken from the MSA VR
    ''' answer. For example, "MSA VR-C3-3" with non-thermo glazing appends " VR-MSAC3-3".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R84042(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                                                   ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim StringTemp As String = String.Empty
        ' " VR" is appended with no condition, so reaching this method always adds it to the
        ' string.
        If True Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value=" VR" />
            '  </OUTPUT>
            '</item>
            StringTemp = " VR"
            rc = rc + StringTemp
            ' No SetMainProperties call comes before this entry, so id 84043 is logged while oRule
            ' still holds rule 84042 from the caller.
            AddHistoryLogEntryStandardValueRule(84043, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, " VR")

        End If

        ' Rules 84044 and 84045 test the same glazing answer with opposite operators, so exactly
        ' one of "-MSA" and "-MST" is appended.
        oRule.SetMainProperties(84044, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlazingMethodAnswer", RuleVariableTypes.MacroParameter, winProps.QV15_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) <> "Thermo Exterior & Interior" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="-MSA" />
            '  </OUTPUT>
            '</item>
            StringTemp = "-MSA"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84044, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "-MSA")

        End If

        oRule.SetMainProperties(84045, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlazingMethodAnswer", RuleVariableTypes.MacroParameter, winProps.QV15_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="-MST" />
            '  </OUTPUT>
            '</item>
            StringTemp = "-MST"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84045, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "-MST")

        End If

        ' The four C3 codes and the five C6 codes share no values, so at most one family code is
        ' added; any other answer adds neither.
        oRule.SetMainProperties(84046, 0, 772, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="C3" />
            '  </OUTPUT>
            '</item>
            StringTemp = "C3"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84046, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "C3")

        End If

        oRule.SetMainProperties(84047, 0, 772, 0, 0, 0)
        ' The C6 family lists five codes, 0 through 4, while C3 lists four, 0 through 3.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="C6" />
            '  </OUTPUT>
            '</item>
            StringTemp = "C6"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84047, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "C6")

        End If

        ' Suffix rules follow: "-0" for C3-0 and C6-0, "-2", "-3" for C3-3 and " -4" for C6-4. The
        ' answers C3-1, C6-1 and C6-3 match none of them and end with the bare family code.
        oRule.SetMainProperties(84033, 0, 772, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="-0" />
            '  </OUTPUT>
            '</item>
            StringTemp = "-0"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84033, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "-0")

        End If

        oRule.SetMainProperties(84032, 0, 772, 0, 0, 0)
        ' The plain answer "Reinforced Meeting Sash" is the only non-MSA value that earns a
        ' suffix. It gives " VR-MSA-2" or " VR-MST-2" with no family code.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2") Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="-2" />
            '  </OUTPUT>
            '</item>
            StringTemp = "-2"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84032, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "-2")

        End If

        oRule.SetMainProperties(84036, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="-3" />
            '  </OUTPUT>
            '</item>
            StringTemp = "-3"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84036, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "-3")

        End If

        ' This fragment has a leading space, so C6-4 yields "C6 -4" rather than "C6-4".
        oRule.SetMainProperties(84041, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value=" -4" />
            '  </OUTPUT>
            '</item>
            StringTemp = " -4"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84041, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, " -4")

        End If

        ' Rule 84554 is set with 0 as its third argument, like 84042. Its condition lists all nine
        ' MSA VR codes, so the door-side suffix is never added for the plain "Reinforced Meeting
        ' Sash" answer.
        oRule.SetMainProperties(84554, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.MacroParameter, winProps.QV16_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4") Then
            ' Assigning the returned string places the "/INT" or "/EXT" suffix after the numeric
            ' suffix.
            rc = GetWindowInstructionValue_Case772_R84554(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds a door-side suffix after an MSA VR code. "/INT" goes on a half door, or on a complete
    ''' door with an interior track; "/EXT" goes on a complete door with any other track. The two
    ''' conditions cannot both hold, and a door answer other than the two listed values adds
    ''' nothing. For example, "Complete Door (2 Sets of Panel)" with "Interior Track" appends
    ''' "/INT".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R84554(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                                                   ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim StringTemp As String = String.Empty
        oRule.SetMainProperties(84553, 0, 772, 0, 0, 0)
        ' The inner AndAlso is grouped inside the OrElse, so the screen configuration matters only
        ' for a complete door; a half door gets "/INT" whatever its track. The trailing "= True"
        ' does not change the outcome.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_CompleteDoorAnswer", RuleVariableTypes.MacroParameter, winProps.QV17_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_CompleteDoorAnswer", RuleVariableTypes.MacroParameter, winProps.QV17_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" _
             AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.MacroParameter, winProps.QV19_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Interior Track")) = True Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="/INT" />
            '  </OUTPUT>
            '</item>
            StringTemp = "/INT"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84553, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "/INT")

        End If

        oRule.SetMainProperties(84555, 0, 772, 0, 0, 0)
        ' This requires a complete door with any track other than "Interior Track", which is
        ' exactly the rest of the complete-door branch above.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_CompleteDoorAnswer", RuleVariableTypes.MacroParameter, winProps.QV17_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" _
           AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.MacroParameter, winProps.QV19_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) <> "Interior Track") = True Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="/EXT" />
            '  </OUTPUT>
            '</item>
            StringTemp = "/EXT"
            rc = rc + StringTemp
            AddHistoryLogEntryStandardValueRule(84555, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValue, BomHistoryTargets.MainString, "/EXT")

        End If

        ' When neither rule matched, rc returns unchanged from the caller.
        Return rc
    End Function

    ''' <summary>
    ''' Computes the case 804 instruction value for one window. It prepares a BOMRule holding the
    ''' window, its parent wrapping and its grille, wraps the window in WindowInfo_WNAIV804 and
    ''' lookup attributes, and writes the default "3". The helper for series 2 or series 23 may then
    ''' overwrite it; any other series returns "3".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case804(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrille As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrille = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        ' A new BOMRule is made on each call; the helpers receive it and change its main
        ' properties before each test.
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille

        Dim StringTemp As String = String.Empty
        Dim DidExecuteAction As Boolean

        ' WinProps holds the answers the helpers compare, plus the cache slot for the
        ' isCallHeight610 custom condition.
        Dim WinProps As New WindowInfo_WNAIV804(oWindow)
        ' The attributes tie the window to AssemblyID; R90040 passes them to CustomCondition
        ' through CustomBOMValueConditionParam.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' DidExecuteAction is set to True just before it is tested, so the default always applies.
        DidExecuteAction = True
        If DidExecuteAction Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="3"/>
            '  </OUTPUT>
            '</item>
            StringTemp = "3"
            ' rc is assigned rather than appended, so the default starts the string. It is logged
            ' with DefaultValue rather than StandardValue.
            rc = StringTemp
            AddHistoryLogEntryStandardValueRule(68400, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DefaultValue, BomHistoryTargets.MainString, "3")
        End If


        ' Series 2 and series 23 are different values of one ID, so at most one helper runs per
        ' call.
        If WinProps.iSeriesID = 2 Then
            ' R90040 may replace the default "3" with "4".
            rc = GetWindowInstructionValue_Case804_R90040(AssemblyID, InstructionID, rc, oRule, WinProps, oAttributes)
        End If
        If WinProps.iSeriesID = 23 Then
            rc = GetWindowInstructionValue_Case804_R90037(AssemblyID, InstructionID, rc, oRule, WinProps, oAttributes)
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Replaces the default with "4" when the door model is "Eclispe", "Pro", "Extra" or "Select"
    ''' and the custom condition isCallHeight610 holds. Otherwise rc returns unchanged. For example,
    ''' model "Pro" with the condition true returns "4", while model "Pro" with it false, or any
    ''' unlisted model, returns the incoming "3".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case804_R90040(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                                                    ByVal winProps As WindowInfo_WNAIV804, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim StringTemp As String = String.Empty
        ' The rule is identified with 804 as its third argument, the same number as the case.
        oRule.SetMainProperties(90038, 0, 804, 0, 0, 0)
        ' Each model test is one OR branch written out in turn. A branch sets RuleResult from the
        ' model match and, on a match, narrows it by the custom condition; later branches run only
        ' while RuleResult is still False.
        Dim RuleResult As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.MacroParameter, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Eclispe"
        If RuleResult Then
            ' CFNotSet_isCallHeight610 guards a lazy cache. CustomCondition is called only the
            ' first time a model matches, and the flag is then cleared so later branches reuse
            ' CF_isCallHeight610 without calling it again.
            If winProps.CFNotSet_isCallHeight610 Then
                winProps.CF_isCallHeight610 = CustomCondition("isCallHeight610", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallHeight610 = False
            End If
            RuleResult = winProps.CF_isCallHeight610
        End If
        ' This branch still runs when a model matched but the condition was false. Its model test
        ' then fails, because one answer cannot equal two different strings, so the result stays
        ' False.
        If Not RuleResult Then
            RuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.MacroParameter, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Pro"
            If RuleResult Then
                If winProps.CFNotSet_isCallHeight610 Then
                    winProps.CF_isCallHeight610 = CustomCondition("isCallHeight610", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallHeight610 = False
                End If
                RuleResult = winProps.CF_isCallHeight610
            End If
        End If
        If Not RuleResult Then
            RuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.MacroParameter, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Extra"
            If RuleResult Then
                If winProps.CFNotSet_isCallHeight610 Then
                    winProps.CF_isCallHeight610 = CustomCondition("isCallHeight610", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallHeight610 = False
                End If
                RuleResult = winProps.CF_isCallHeight610
            End If
        End If
        If Not RuleResult Then
            RuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.MacroParameter, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Select"
            If RuleResult Then
                If winProps.CFNotSet_isCallHeight610 Then
                    winProps.CF_isCallHeight610 = CustomCondition("isCallHeight610", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallHeight610 = False
                End If
                RuleResult = winProps.CF_isCallHeight610
            End If
        End If
        ' This is the result of the chained tests, and only here is the string changed.
        If RuleResult Then
            '<item refid="Actions.Standard Output">
            '  <OUTPUT>
            '    <TEXT value="4" />
            '  </OUTPUT>
            '</item>
            StringTemp = "4"
            ' rc is replaced rather than appended, so the result is "4" alone, not "34".
            rc = StringTemp
            ' It is logged as DefaultValue, the same action as the "3" it overrides.
            AddHistoryLogEntryStandardValueRule(90038, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DefaultValue, BomHistoryTargets.MainString, "4")

        End If

        Return rc
    End Function


End Class
