Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports ZALDETIA.DataServices
Imports ZALDETIA.BaseDataObjects

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the footlock code for instruction 790 from the single Hardware/Footlock answer.
    ''' Each rule compares that answer against one exact text and appends its code. Since the
    ''' texts differ, at most one code is normally added. For example, "Prepped for Footlock"
    ''' gives "FLP", and any other answer returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case790(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        Dim bomValue As String = String.Empty ' This is the BOM output value which will be returned by this routine
        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read
        ' below without a check.
        Dim curWindow As WeltaRia.AWindow = SourceWindow ' "curWindow" is used "pound sign" (#) notation in line item rules
        Dim curWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim curGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Set the "wrapping" and "grilleapp" objects
        curWrapping = curWindow.ParentWrapping
        curGrilleApp = curWindow.Grilleapp

        'Declare the BOMRule object for Line Item and TiePoint rules
        Dim myRule As New BOMRule

        'If BOMRule is not instantiated with curWindow, curWrapping and curGrilleApp
        'then remember to set curTiePoint if it will be required.  We do this AFTER
        'marker formulas are evaluated
        myRule.Window = curWindow
        ' The rule object gets the window context once. Each line item below then calls
        ' SetMainProperties on the same object with its own material number before its lookup.
        myRule.Wrapping = curWrapping
        myRule.GrilleApp = curGrilleApp

        'Set up local variables to hold results of Variable lookups
        Dim strSaveValue As String = String.Empty
        ' boolDoLookup is reassigned by every line item, so one rule's result never carries
        ' into the next.
        Dim boolDoLookup As Boolean


        'Set up Instruction specific variables
        'Please reference proper variables in paradigm plus to confirm correct answers are being referenced
        'Footlock WH Black  
        Dim iWin_Hardware_FootlockAnswer As New WindowInfo_WNAIV790(curWindow)


        'Line Item Processing
        'Line Item Being processed: Footlock WH - FLI-WH - 90636
        myRule.SetMainProperties(90636, 0, 790, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Hardware_FootlockAnswer", RuleVariableTypes.UserInput, iWin_Hardware_FootlockAnswer.QV2_Hardware_FootlockAnswer, _
            RuleSections.None, "Hardware", "Footlock")) = "Footlock")

        ' The history entry receives bomValue after the append, meaning the whole code built
        ' so far. The fragment itself is passed as the last argument.
        If boolDoLookup Then
            strSaveValue = "FLI-WH"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(90636, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "FLI-WH")

        End If

        'Line Item Being processed: Footlock BK - FLI-BK - 90637 
        myRule.SetMainProperties(90637, 0, 790, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                     New RuleVariable("QV2_Hardware_FootlockAnswer", RuleVariableTypes.UserInput, iWin_Hardware_FootlockAnswer.QV2_Hardware_FootlockAnswer, _
            RuleSections.None, "Hardware", "Footlock")) = "Footlock Black")
        ' This is an exact text match, so "Footlock Black" does not also satisfy the
        ' "Footlock" rule above. The two codes cannot both be appended.
        If boolDoLookup Then
            strSaveValue = "FLI-BK"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(90637, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "FLI-BK")
        End If

        'Line Item Being processed: Footlock Prepped - FLP - 72793
        myRule.SetMainProperties(72793, 0, 790, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Hardware_FootlockAnswer", RuleVariableTypes.UserInput, iWin_Hardware_FootlockAnswer.QV2_Hardware_FootlockAnswer, _
            RuleSections.None, "Hardware", "Footlock")) = "Prepped for Footlock")
        ' This is the last footlock rule. The order of the three only matters if more than one
        ' matched, because each one appends.
        If boolDoLookup Then
            strSaveValue = "FLP"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(72793, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "FLP")
        End If

        ' This is empty when the answer matched none of the three texts, and callers get
        ' String.Empty rather than Nothing.
        Return bomValue

    End Function ' GetWindowInstructionValue_Case790


    ''' <summary>
    ''' Builds the jamb extension code for instruction 795 by appending fragments in a fixed
    ''' order: "FEI", the side count, the width code, the custom depth, "-LOOSE", then the Luma
    ''' pieces. The kill rule in between can replace everything built so far. Example: "Loose 4
    ''' Sides", width "10"" (Extended to Interior)", series 18, jamb width "Other (Jamb
    ''' Extension Included)" and no matching Luma answer gives "FEI44-LOOSE".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case795(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        ' The same WindowInfo_WNAIV795 object supplies every answer read below (QV2 to QV6)
        ' and also iSeriesID.
        Dim bomValue As String = String.Empty ' This is the BOM output value which will be returned by this routine
        Dim curWindow As WeltaRia.AWindow = SourceWindow ' "curWindow" is used "pound sign" (#) notation in line item rules
        Dim curWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim curGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Set the "wrapping" and "grilleapp" objects
        curWrapping = curWindow.ParentWrapping
        curGrilleApp = curWindow.Grilleapp

        'Declare the BOMRule object for Line Item and TiePoint rules
        Dim myRule As New BOMRule

        'If BOMRule is not instantiated with curWindow, curWrapping and curGrilleApp
        'then remember to set curTiePoint if it will be required.  We do this AFTER
        'marker formulas are evaluated
        myRule.Window = curWindow
        myRule.Wrapping = curWrapping
        myRule.GrilleApp = curGrilleApp

        'Set up local variables to hold results of Variable lookups
        Dim strSaveValue As String = String.Empty
        Dim boolDoLookup As Boolean

        'Set up Instruction specific variables
        'Please reference proper variables in paradigm plus to confirm correct answers are being referenced
        'BP Unconditional Rule
        Dim iWin_Frame_InteriorJambExtensionApplicationMethodAnswer As New WindowInfo_WNAIV795(curWindow)

        ' Get the 'lookup' object
        Dim myLookupAttribute As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Line Item Processing
        'Line Item Being processed: BP Unconditional Rule - FEI - 67952
        boolDoLookup = 1 = 1
        ' "FEI" is always the first fragment. Every later rule appends after it, except the
        ' kill rule, which overwrites the whole value.
        If boolDoLookup Then
            strSaveValue = "FEI"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67952, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "FEI")
        End If


        'Line Item Being processed: Interior Jamb Extension Application Method Applied 3 sides - 3 - 67953 
        myRule.SetMainProperties(67953, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Applied 3 Sides") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Loose 3 Sides")
        ' The "Applied" and "Loose" variants give the same side count. Only the later -LOOSE
        ' rule tells them apart, and only for series 18.
        If boolDoLookup Then
            strSaveValue = "3"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67953, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "3")
        End If

        'Line Item Being processed: Interior Jamb Extension Application Method Applied 4 sides - 4 - 67954
        myRule.SetMainProperties(67954, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Applied 4 Sides") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Loose 4 Sides")
        ' This is the 4-side twin of the rule above. The two method lists do not overlap, so
        ' at most one of "3" and "4" is appended.
        If boolDoLookup Then
            strSaveValue = "4"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67954, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "4")
        End If

        'Line Item Being processed: Other Jamb Extension Width Type 8 1/4 - 1 - 67955
        myRule.SetMainProperties(67955, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")
        ' Width codes compare against the exact answer text, including the inch mark and the
        ' brackets. "8 1/2"" Extended to Interior", without brackets, is a different answer
        ' and is handled by the custom branch.
        If boolDoLookup Then
            strSaveValue = "1"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67955, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1")
        End If

        'Line Item Being processed: Other Jamb Extension Width Type 9 1/4 - 2 - 67956
        myRule.SetMainProperties(67956, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")
        ' Examples: "Applied 3 Sides" with "9 1/4"" (Extended to Interior)" gives "FEI32", and
        ' the same width with "Loose 4 Sides" gives "FEI42".
        If boolDoLookup Then
            strSaveValue = "2"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67956, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "2")
        End If

        'Line Item Being processed: Other Jamb Extension Width Type 8 3/4 - 3 - 67957
        myRule.SetMainProperties(67957, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        If iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID = 18 OrElse CSRuleVariableValue(myRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) <> "9 3/4"" (Extended to Interior)" Then boolDoLookup = False Else boolDoLookup = True
        ' The single-line If makes this true only when the series is not 18 and the width is
        ' "9 3/4"" (Extended to Interior)". For series 18 that same width takes the "C-"
        ' branch plus a custom depth instead, for example "FEI3C-" followed by the depth.
        If boolDoLookup Then
            strSaveValue = "3"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67957, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "3")
        End If

        'Line Item Being processed: Other Jamb Extension Width Type 10 - 4 - 67958
        myRule.SetMainProperties(67958, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)")
        ' The "10"" (Extended to Interior)" code is "4", the same digit as the 4-side count. A
        ' value such as "FEI44" therefore depends on this fixed order to be read back.
        If boolDoLookup Then
            strSaveValue = "4"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67958, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "4")
        End If

        'Line Item Being processed: Other Jamb Extension Width Custom (HPR) - C- - 67959
        myRule.SetMainProperties(67959, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 1/2"" Extended to Interior") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/2"" Extended to Interior") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 3/4"" Extended to Interior") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior") OrElse (iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID = 18 AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)")
        ' The "C-" set is the 72768 set plus "Custom". Every "C-" is therefore followed by
        ' exactly one custom depth from one of the next two rules, and no plain width code
        ' appears alongside it.
        If boolDoLookup Then
            strSaveValue = "C-"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(67959, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "C-")
        End If


        'Line Item Being processed: Other Jamb Extension Width Custom - 72334 
        myRule.SetMainProperties(72334, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom")
        ' Only "Custom" takes this branch. The fixed sizes take the next rule, so the two
        ' custom-depth rules never both append.
        If boolDoLookup Then
            ' The depth text comes from the custom function, using the window and assembly
            ' lookup object built above. Whatever it returns is appended unchanged directly
            ' after "C-".
            strSaveValue = CustomBOMValue("GetSliderFrameDepthFractionnal", New CustomBOMValueParam(myLookupAttribute))
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryCustomFunctionRule(72334, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "GetSliderFrameDepthFractionnal")

        End If

        'Line Item Being processed: Other Jamb Extension Width Custom - 72768 
        myRule.SetMainProperties(72768, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 1/2"" Extended to Interior") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/2"" Extended to Interior") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 3/4"" Extended to Interior") OrElse (iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID = 18 AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior")
        ' This covers the fixed sizes that are not given a numeric code. The series 18
        ' condition mirrors the one in the "C-" rule, so both rules agree on when "9 3/4""
        ' (Extended to Interior)" counts as custom.
        If boolDoLookup Then
            strSaveValue = CustomBOMValue("GetSliderFrameDepthFractionnal", New CustomBOMValueParam(myLookupAttribute))
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryCustomFunctionRule(72768, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "GetSliderFrameDepthFractionnal")

        End If

        'Line Item Being processed: Jamb Width Type Other (Jamb Extension Included) -LOOSE - 80090 
        myRule.SetMainProperties(80090, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        If (iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID = 18 AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV4_Frame_JambWidthAnswer, _
            RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Loose 3 Sides" Then
            boolDoLookup = True
        ElseIf iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID = 18 AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV4_Frame_JambWidthAnswer, _
            RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV2_Frame_InteriorJambExtensionApplicationMethodAnswer, _
            RuleSections.None, "Frame", "Interior Jamb Extension Application Method")) = "Loose 4 Sides" Then
            boolDoLookup = True
        Else
            boolDoLookup = False
        End If
        ' "-LOOSE" is added only for series 18 with jamb width "Other (Jamb Extension
        ' Included)" and a Loose method. The two branches differ only in "Loose 3 Sides"
        ' versus "Loose 4 Sides", and "Applied" methods never get the suffix.
        If boolDoLookup Then
            strSaveValue = "-LOOSE"
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(80090, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "-LOOSE")

        End If

        'Line Item Being processed: Kill Material - 84243 
        myRule.SetMainProperties(84243, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV4_Frame_JambWidthAnswer, _
            RuleSections.None, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")
        ' Kill material: when the jamb width is anything other than "Other (Jamb Extension
        ' Included)", the code built so far is replaced by a single space and logged as an
        ' Update. The rule must stay after every fragment-building rule above, because moving
        ' it earlier would let those fragments survive in the result.
        If boolDoLookup Then
            strSaveValue = " "
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(84243, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, " ")

        End If

        'Line Item Being processed: Luma Exterior Frame Extension FEE-1 3/8" - 84199 
        myRule.SetMainProperties(84199, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        If iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.iSeriesID <> 18 OrElse CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV5_Frame_LumaExteriorFrameExtensionAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV5_Frame_LumaExteriorFrameExtensionAnswer, _
            RuleSections.None, "Frame", "Luma Exterior Frame Extension")) <> "1 3/8 Aluminum Extension" Then boolDoLookup = False Else boolDoLookup = True
        ' This rule runs after the kill rule and appends. With a non-Other jamb width the
        ' result is therefore the kill space plus this fragment's own leading space, " " & "
        ' FEE-1 3/8""". It is true only for series 18 with "1 3/8 Aluminum Extension".
        If boolDoLookup Then
            strSaveValue = " FEE-1 3/8"""
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(84199, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, " FEE-1 3/8""")

        End If

        'Line Item Being processed: Luma Extension Material FEI-1 3/8" - 84605
        myRule.SetMainProperties(84605, 0, 795, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV4_Frame_JambWidthAnswer, _
            RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV6_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV6_Frame_LumaExtensionMaterialAnswer, _
            RuleSections.None, "Frame", "Luma Extension Material")) = "Aluminum" AndAlso (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.UserInput, iWin_Frame_InteriorJambExtensionApplicationMethodAnswer.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/8"" Extended to Interior")
        ' This rule needs jamb width "Other (Jamb Extension Included)", so it never follows
        ' the kill rule. The width "9 1/8"" Extended to Interior" matches no width code above.
        ' For example, "Applied 3 Sides" on a series other than 18 with Aluminum gives "FEI3
        ' FEI-1 3/8""".
        If boolDoLookup Then
            strSaveValue = " FEI-1 3/8"""
            'Assign final result value to ReturnValue
            bomValue &= strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(84605, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, " FEI-1 3/8""")

        End If

        ' The value may start with a space when the kill rule fired. Without any match except
        ' the unconditional rule, it is at least "FEI" or " ".
        Return bomValue

    End Function ' GetWindowInstructionValue_Case795


    ''' <summary>
    ''' Picks the glazing vinyl colour code for instruction 992. These rules assign rather than
    ''' append, so the result is a single code or empty. If both matched, Black, evaluated last,
    ''' would win.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case992(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        Dim bomValue As String = String.Empty ' This is the BOM output value which will be returned by this routine
        Dim curWindow As WeltaRia.AWindow = SourceWindow ' "curWindow" is used "pound sign" (#) notation in line item rules
        Dim curWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim curGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Set the "wrapping" and "grilleapp" objects
        curWrapping = curWindow.ParentWrapping
        curGrilleApp = curWindow.Grilleapp

        'Declare the BOMRule object for Line Item and TiePoint rules
        Dim myRule As New BOMRule

        'If BOMRule is not instantiated with curWindow, curWrapping and curGrilleApp
        'then remember to set curTiePoint if it will be required.  We do this AFTER
        'marker formulas are evaluated
        myRule.Window = curWindow
        myRule.Wrapping = curWrapping
        myRule.GrilleApp = curGrilleApp

        'Set up local variables to hold results of Variable lookups
        Dim strSaveValue As String = String.Empty
        Dim boolDoLookup As Boolean

        'Set up Instruction specific variables
        'Please reference proper variables in paradigm plus to confirm correct answers are being referenced
        'Glazing Vinyl Color  
        Dim iWin_ColorFinish_GlazingVinylColorAnswer As New WindowInfo_WNAIV992(curWindow)


        'Line Item Processing
        'Line Item Being processed: Glazing Vinyl White Color (WH-GLZ) - 75030 
        myRule.SetMainProperties(75030, 0, 992, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.UserInput, iWin_ColorFinish_GlazingVinylColorAnswer.QV2_ColorFinish_GlazingVinylColorAnswer, _
            RuleSections.None, "Color / Finish", "Glazing Vinyl Color")) = "White")
        ' The action here is Update, not Add, because the code replaces bomValue instead of
        ' extending it.
        If boolDoLookup Then
            strSaveValue = "WH-GLZ"
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(75030, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, "WH-GLZ")


        End If

        'Line Item Being processed: Glazing Vinyl Black Color (BK-GLZ) - 75031 
        myRule.SetMainProperties(75031, 0, 992, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.UserInput, iWin_ColorFinish_GlazingVinylColorAnswer.QV2_ColorFinish_GlazingVinylColorAnswer, _
            RuleSections.None, "Color / Finish", "Glazing Vinyl Color")) = "Black")

        ' Only "White" and "Black" are recognised. Any other colour answer leaves bomValue
        ' empty.
        If boolDoLookup Then
            strSaveValue = "BK-GLZ"
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Enabled
            AddHistoryLogEntryStandardValueRule(75031, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, "BK-GLZ")


        End If

        ' Returns "WH-GLZ", "BK-GLZ" or String.Empty.
        Return bomValue

    End Function ' GetWindowInstructionValue_Case992


    ''' <summary>
    ''' Maps the Unit Type/Assembly answer to a handle code for instruction 993. The two "Handle
    ''' Installed" style answers give "P-INST", the two "Loose Handle Kit" style answers give
    ''' "P-KIT", and anything else returns empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case993(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        Dim bomValue As String = String.Empty ' This is the BOM output value which will be returned by this routine
        Dim curWindow As WeltaRia.AWindow = SourceWindow ' "curWindow" is used "pound sign" (#) notation in line item rules
        Dim curWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim curGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Set the "wrapping" and "grilleapp" objects
        curWrapping = curWindow.ParentWrapping
        curGrilleApp = curWindow.Grilleapp

        'Declare the BOMRule object for Line Item and TiePoint rules
        Dim myRule As New BOMRule

        'If BOMRule is not instantiated with curWindow, curWrapping and curGrilleApp
        'then remember to set curTiePoint if it will be required.  We do this AFTER
        'marker formulas are evaluated
        myRule.Window = curWindow
        myRule.Wrapping = curWrapping
        myRule.GrilleApp = curGrilleApp

        'Set up local variables to hold results of Variable lookups
        Dim strSaveValue As String = String.Empty
        Dim boolDoLookup As Boolean

        'Set up Instruction specific variables
        'Please reference proper variables in paradigm plus to confirm correct answers are being referenced
        'Unit Type Assembly  
        Dim iWin_UnitType_AssemblyAnswer As New WindowInfo_WNAIV993(curWindow)


        'Line Item Processing
        'Line Item Being processed: Install Handle (P-INST) - 75032 
        myRule.SetMainProperties(75032, 0, 993, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.UserInput, iWin_UnitType_AssemblyAnswer.QV2_UnitType_AssemblyAnswer, _
            RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.UserInput, iWin_UnitType_AssemblyAnswer.QV2_UnitType_AssemblyAnswer, _
            RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Installed")
        ' The texts must match exactly, so "Knocked Down (Frame Assembled)" without the handle
        ' clause falls to P-KIT, not here.
        If boolDoLookup Then
            strSaveValue = "P-INST"
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(75032, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, "P-INST")


        End If

        'Line Item Being processed: Loose Handle Kit (P-KIT) - 75033 
        myRule.SetMainProperties(75033, 0, 993, 0, 0, 0) 'MainMaterial, SubMaterial, Instruction, MinValue and MaxValue
        ''GroupNumber, ItemOrder
        boolDoLookup = (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.UserInput, iWin_UnitType_AssemblyAnswer.QV2_UnitType_AssemblyAnswer, _
            RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)") OrElse (CSRuleVariableValue(myRule, _
                                    New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.UserInput, iWin_UnitType_AssemblyAnswer.QV2_UnitType_AssemblyAnswer, _
            RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Kit")
        ' The answer lists for the two rules do not overlap, and each rule assigns. If they
        ' ever did both match, "P-KIT" would win as the later assignment.
        If boolDoLookup Then
            strSaveValue = "P-KIT"
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Active
            AddHistoryLogEntryStandardValueRule(75033, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, "P-KIT")


        End If

        ' Returns "P-INST", "P-KIT" or String.Empty.
        Return bomValue

    End Function ' GetWindowInstructionValue_Case993


    ''' <summary>
    ''' Instruction 980 reads no answers. Its single rule is unconditional, so the result is
    ''' always "HR", with one Update history entry per call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case980(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        Dim bomValue As String = String.Empty ' This is the BOM output value which will be returned by this routine
        Dim curWindow As WeltaRia.AWindow = SourceWindow ' "curWindow" is used "pound sign" (#) notation in line item rules
        Dim curWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim curGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Set the "wrapping" and "grilleapp" objects
        curWrapping = curWindow.ParentWrapping
        curGrilleApp = curWindow.Grilleapp

        'Declare the BOMRule object for Line Item and TiePoint rules
        Dim myRule As New BOMRule

        'If BOMRule is not instantiated with curWindow, curWrapping and curGrilleApp
        'then remember to set curTiePoint if it will be required.  We do this AFTER
        'marker formulas are evaluated
        myRule.Window = curWindow
        myRule.Wrapping = curWrapping
        myRule.GrilleApp = curGrilleApp

        'Set up local variables to hold results of Variable lookups
        Dim strSaveValue As String = String.Empty
        Dim boolDoLookup As Boolean

        'Line Item Processing
        'Line Item Being processed: Cut Off Saw and Head Trimmer - HR - 74064
        boolDoLookup = 1 = 1
        ' This is always true, so the history entry is written on every call.
        If boolDoLookup Then
            strSaveValue = "HR"
            'Assign final result value to ReturnValue
            bomValue = strSaveValue
            'History Logging Enabled
            AddHistoryLogEntryStandardValueRule(74064, bomValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Update, BomHistoryTargets.Value, "HR")

        End If

        Return bomValue

    End Function ' GetWindowInstructionValue_Case980


End Class
