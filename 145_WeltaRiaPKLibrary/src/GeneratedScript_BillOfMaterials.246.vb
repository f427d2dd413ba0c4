' Computes the bill-of-materials value string for individual assembly instructions of a window,
' with one private function per instruction case. Each case function puts its source window, the
' window's parent wrapping and its grille app into a BOMRule, starts from an empty result and runs
' its instructions in order. Each instruction may set, append to, add to or subtract from the
' running result, and then records what it did through an AddHistoryLogEntry call. Conditions come
' from window properties held in a WindowInfo_WNAIV object, from question answers compared through
' CSRuleVariableValue, or from named custom conditions. Larger cases hand the running result to
' helper functions that take it by value and return the updated string, which the caller assigns
' back.
Imports WeltaRia

'NOTE: This file contains code that is automatically generated.

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue_Case functions"
    ''' <summary>
    ''' Always returns the fixed text "Modular Sidelite", because its single instruction has no
    ''' condition. SourceWindow must not be Nothing, since its ParentWrapping is read before any
    ''' instruction runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case542(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Lookup_Routines - RID#542.592


        Dim Rc As String = String.Empty

        ' This setup block starts every case function: the rule object carries the window, its
        ' wrapping and its grille app, and later rule evaluations receive that rule.
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        ' bResult is set to True because the instruction is unconditional; the If keeps the same
        ' shape as the conditional instructions.
        Dim bResult As Boolean

        '`````````````Instruction: Set modular sidelite option - GUI Object 44604
        bResult = True
        If bResult Then
            lookupResult = "Modular Sidelite"
            Rc = lookupResult
            ' The history entry records GUI object 44604, the new value, a Set action on the value
            ' and the constant text, with -1 passed for the two extra integer arguments.
            AddHistoryLogEntryStandardValueRule(44604, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Modular Sidelite")
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case542

    ''' <summary>
    ''' Returns the Unit assembly's Panel Height adjusted by the custom condition AcI674Cas. When
    ''' the condition holds, 0.125 is subtracted; otherwise 1.125 is added, so exactly one of the
    ''' two arithmetic instructions runs. For a Panel Height of "30", the result is
    ''' SingleToString(29.875) when the condition holds and SingleToString(31.125) when it does not.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case977(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#977.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        ' result and source hold the parsed running value and the parsed constant for the
        ' arithmetic instructions.
        Dim result As Single = 0
        Dim source As Single = 0
        Dim bResult As Boolean
        ' winProps stores the custom condition outcome in a CF_ value together with a CFNotSet_
        ' flag, so the second instruction can reuse the first evaluation.
        Dim winProps As New WindowInfo_WNAIV977(oWindow)
        ' oAttributes bundles the source window and the assembly ID for the lookup routines and
        ' the custom-condition parameter.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '`````````````Instruction: Get the assembly instruction value from the Unit BOM - GUI Object 74013
        bResult = True
        If bResult Then
            ' The running result starts from another assembly's instruction value; the arithmetic
            ' below handles this value being empty or not numeric.
            lookupResult = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel Height")
            Rc = lookupResult

            AddHistoryLogEntryVirtualFunctionRule(74013, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel Height"})
        End If

        '`````````````Instruction: Subtract the value - GUI Object 74016
        If winProps.CFNotSet_AcI674Cas Then
            ' The custom condition is evaluated only while the CFNotSet flag is still set;
            ' clearing the flag right afterwards keeps the outcome for the Add instruction further
            ' down.
            winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI674Cas = False
        End If
        ' bResult takes the stored outcome, whether it was just computed or was already set.
        bResult = winProps.CF_AcI674Cas
        If bResult Then
            lookupResult = "0.125"
            ' The arithmetic runs only when both the running value and the constant parse as
            ' Single; SingleToString turns the sum or difference back into text.
            If FormatAsSingle(Rc, result) Then
                If FormatAsSingle(lookupResult, source) Then
                    result = result - source
                    Rc = SingleToString(result)
                Else
                    ' If Rc parses but the constant does not, the constant text replaces Rc.
                    Rc = lookupResult
                End If
            Else
                ' When Rc does not parse, an empty Rc becomes the m_sError message formatted with
                ' the GUI object number and the operation name, while non-empty, non-numeric text
                ' is passed through unchanged.
                If Rc.Length = 0 Then
                    Rc = String.Format(m_sError, "74016", "subtract from")
                End If
            End If
            ' The history entry is written whether or not the arithmetic succeeded, so it can also
            ' log an error message or an unchanged value.
            AddHistoryLogEntryStandardValueRule(74016, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.125")
        End If

        '`````````````Instruction: Add the value - GUI Object 74024
        If winProps.CFNotSet_AcI674Cas Then
            ' The Subtract instruction has already cleared the flag, so this block does not call
            ' CustomCondition again within this call.
            winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI674Cas = False
        End If
        ' Negating the same stored outcome makes this instruction the complement of the Subtract
        ' instruction.
        bResult = Not winProps.CF_AcI674Cas
        If bResult Then
            lookupResult = "1.125"
            If FormatAsSingle(Rc, result) Then
                If FormatAsSingle(lookupResult, source) Then
                    result = result + source
                    Rc = SingleToString(result)
                Else
                    Rc = lookupResult
                End If
            Else
                If Rc.Length = 0 Then
                    Rc = String.Format(m_sError, "74024", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(74024, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.125")
        End If

        Return Rc
    End Function 'End GetWindowInstructionValue_Case977

    ''' <summary>
    ''' Returns the Unit assembly's Panel Height, increased by 1.125 when either custom condition
    ''' AcI532Cwsa or AcI532Csaw holds, and unchanged otherwise. For a Panel Height of "30" with
    ''' either condition true, the result is SingleToString(31.125).
    ''' </summary>
    Private Function GetWindowInstructionValue_Case43(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#43.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim result As Single = 0
        Dim source As Single = 0
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV43(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '`````````````Instruction: Get the assembly instruction value from the Unit BOM - GUI Object 50607
        bResult = True
        If bResult Then
            lookupResult = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel Height")
            Rc = lookupResult

            AddHistoryLogEntryVirtualFunctionRule(50607, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel Height"})
        End If

        '`````````````Instruction: Add the value - GUI Object 54532
        If winProps.CFNotSet_AcI532Cwsa Then
            winProps.CF_AcI532Cwsa = CustomCondition("AcI532Cwsa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Cwsa = False
        End If
        bResult = winProps.CF_AcI532Cwsa
        ' AcI532Csaw is evaluated only when AcI532Cwsa is false, which gives an OR that skips the
        ' second custom condition once the first one holds.
        If Not bResult Then
            If winProps.CFNotSet_AcI532Csaw Then
                winProps.CF_AcI532Csaw = CustomCondition("AcI532Csaw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Csaw = False
            End If
            bResult = winProps.CF_AcI532Csaw
        End If
        If bResult Then
            lookupResult = "1.125"
            ' This uses the same parse-then-add pattern as case 977. If Rc parses but the constant
            ' does not, the constant replaces Rc; if Rc does not parse, only an empty Rc is turned
            ' into the m_sError message.
            If FormatAsSingle(Rc, result) Then
                If FormatAsSingle(lookupResult, source) Then
                    result = result + source
                    Rc = SingleToString(result)
                Else
                    Rc = lookupResult
                End If
            Else
                If Rc.Length = 0 Then
                    Rc = String.Format(m_sError, "54532", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(54532, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.125")
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case43

    ''' <summary>
    ''' Returns "50" by default and overrides it with "60" when the current answer to Hardware /
    ''' Multi-Point Handle Model is "Rhino". The default must be set first; reversing the two
    ''' instructions would let "50" overwrite the override.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1003(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Style.Frame-T - RID#1003.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV1003(oWindow)

        '`````````````Instruction: Vinyl Handle Length - GUI Object 76253
        bResult = True
        If bResult Then
            lookupResult = "50"
            Rc = lookupResult
            AddHistoryLogEntryStandardValueRule(76253, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "50")
        End If

        '`````````################ Execute CustomBOMValueCondition - GUI Object 76254
        oRule.SetMainProperties(76254, 0, 1003, 0, 0, 0)
        ' SetMainProperties is called with GUI object 76254 and case number 1003 before the rule
        ' is passed to CSRuleVariableValue, which compares the current answer supplied via
        ' winProps with "Rhino".
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleModelAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_MultiPointHandleModelAnswer, RuleSections.None, "Hardware", "Multi-Point Handle Model")) = "Rhino")
        If bResult Then
            lookupResult = "60"
            Rc = lookupResult
            AddHistoryLogEntryStandardValueRule(76254, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "60")
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case1003


    ''' <summary>
    ''' Returns the display name of the Hardware Type answer, but only when that answer is one of
    ''' the three multipoint hardware types; for any other answer the result stays empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case618(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#618.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV618(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '`````````################ Execute CustomBOMValueCondition - GUI Object 49424
        oRule.SetMainProperties(49424, 0, 618, 0, 0, 0)
        ' OrElse stops at the first matching string, so CSRuleVariableValue is called one to three
        ' times with an identical RuleVariable, and each call compares the same Hardware Type
        ' answer.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "Multipoint Lock Installed") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
        If bResult Then
            ' The returned value comes from a separate display-name lookup, not from the string
            ' compared above.
            lookupResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Hardware", "Hardware Type")
            Rc = lookupResult

            AddHistoryLogEntryVirtualFunctionRule(49424, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", New String() {"Hardware", "Hardware Type"})
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case618

    ''' <summary>
    ''' Returns the display name of the current answer to Hardware / Multi-Point Handle Finish, with
    ''' no condition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case217(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#217.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bResult As Boolean

        '`````````````Instruction: Get the question's current value - GUI Object 47140
        bResult = True
        If bResult Then
            lookupResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Hardware", "Multi-Point Handle Finish")
            Rc = lookupResult

            ' The virtual-function history entry also records the function name and its two
            ' arguments, so the log shows which question was read.
            AddHistoryLogEntryVirtualFunctionRule(47140, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", New String() {"Hardware", "Multi-Point Handle Finish"})
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case217

    ''' <summary>
    ''' Always returns the fixed text "Keyed Alike", because its only instruction is unconditional.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case218(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Style.Frame-T - RID#218.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean

        '`````````````Instruction: Set Hardware | Multi-Point Handle Lock - GUI Object 7192
        bResult = True
        If bResult Then
            lookupResult = "Keyed Alike"
            Rc = lookupResult
            AddHistoryLogEntryStandardValueRule(7192, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Keyed Alike")
        End If

        Return Rc
    End Function 'End GetWindowInstructionValue_Case218

    ''' <summary>
    ''' Chooses the handle model text from the Hardware Type answer. For the three multipoint types
    ''' it returns the backend name of the Multi-Point Handle Model answer, and for "Pull Bar" it
    ''' builds a pull bar description through the 85270 helper. Both conditions test the same
    ''' Hardware Type answer against different strings; for any other answer the result stays empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case699(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#699.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV699(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '`````````################ Execute CustomBOMValueCondition - GUI Object 61282
        oRule.SetMainProperties(61282, 0, 699, 0, 0, 0)
        ' These are three comparisons against the same answer, joined with OrElse so later calls
        ' are skipped once one matches.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "Multipoint Lock Installed") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
        If bResult Then
            ' The backend name is used here, where case 618 uses the display name of a question.
            lookupResult = GetWindowQuestionCurrentAnswerBackendName(oAttributes, "Hardware", "Multi-Point Handle Model")
            Rc = lookupResult

            AddHistoryLogEntryVirtualFunctionRule(61282, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Current Answer Backend Name (Window)", New String() {"Hardware", "Multi-Point Handle Model"})
        End If

        '`````````################ Execute CustomBOMValueCondition - GUI Object 85270
        oRule.SetMainProperties(85270, 0, 0, 0, 0, 0)
        ' The rule is stamped again with GUI object 85270 before this comparison, since oRule
        ' still carries 61282 from the previous instruction.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HardwareTypeAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV2_Hardware_HardwareTypeAnswer, RuleSections.None, "Hardware", "Hardware Type")) = "Pull Bar")
        If bResult Then
            ' The helper receives Rc by value and returns the rebuilt string, which replaces Rc
            ' here.
            Rc = GetWindowInstructionValue_Case699_R85270(AssemblyID, InstructionID, Rc, oRule, winProps, oAttributes)
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case699

    ''' <summary>
    ''' Builds the pull bar text from three parts. It sets "P-BAR ", appends "FLAT " or "ROUND "
    ''' according to the Pull Bar Style answer, then always appends the Pull Bar Length value. For a
    ''' Round Pull Bar whose length lookup returns "36", rc becomes "P-BAR ROUND 36"; a style
    ''' matching neither string gives "P-BAR 36". The incoming rc is always overwritten by the first
    ''' instruction.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case699_R85270(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV699, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '`````````````Instruction: Set P-BAR - GUI Object 85269
        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean = True
        If bResult Then
            ' The trailing space in each fragment separates the parts once they are concatenated.
            lookupResult = "P-BAR "
            rc = lookupResult

            AddHistoryLogEntryStandardValueRule(85269, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "P-BAR ")
        End If

        '`````````################ Execute CustomBOMValueCondition - GUI Object 85271
        oRule.SetMainProperties(85271, 0, 699, 0, 0, 0)
        ' oRule is stamped with this instruction's GUI object before each answer comparison.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_PullBarStyleAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV3_Hardware_PullBarStyleAnswer, RuleSections.None, "Hardware", "Pull Bar Style")) = "Flat Pull Bar")
        If bResult Then
            lookupResult = "FLAT "
            ' += appends the fragment, and the history entry uses the Append action to match.
            rc += lookupResult

            AddHistoryLogEntryStandardValueRule(85271, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "FLAT ")
        End If

        '`````````################ Execute CustomBOMValueCondition - GUI Object 85272
        oRule.SetMainProperties(85272, 0, 699, 0, 0, 0)
        ' Flat and Round compare the same answer against different strings, so for a given answer
        ' at most one of the two fragments is appended.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_PullBarStyleAnswer", RuleVariableTypes.CurrentAnswer, winProps.QV3_Hardware_PullBarStyleAnswer, RuleSections.None, "Hardware", "Pull Bar Style")) = "Round Pull Bar")
        If bResult Then
            lookupResult = "ROUND "
            rc += lookupResult

            AddHistoryLogEntryStandardValueRule(85272, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "ROUND ")
        End If


        ' The length instruction has no condition and no SetMainProperties call; its history entry
        ' uses GUI object 85273.
        bResult = True
        If bResult Then
            ' The float value is appended as returned by GetWindowQuestionCurrentFloatValue, so
            ' the text formatting of that value decides how the length appears in the result.
            lookupResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Hardware", "Pull Bar Length")
            rc += lookupResult

            AddHistoryLogEntryVirtualFunctionRule(85273, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "Get Question Float Value (Window)", New String() {"Hardware", "Pull Bar Length"})
        End If

        Return rc
    End Function 'End GetWindowInstructionValue_Case699_R85270

    ''' <summary>
    ''' Returns the display name of the current answer to Hardware / Multi-Point Handle Type, with
    ''' no condition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case216(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Bill_Of_Material.Control_List_Items - RID#216.592


        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````

        Dim lookupResult As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bResult As Boolean

        '`````````````Instruction: Get the question's current value - GUI Object 47141
        bResult = True
        If bResult Then
            lookupResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Hardware", "Multi-Point Handle Type")
            Rc = lookupResult

            AddHistoryLogEntryVirtualFunctionRule(47141, Rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", New String() {"Hardware", "Multi-Point Handle Type"})
        End If


        Return Rc
    End Function 'End GetWindowInstructionValue_Case216

    ''' <summary>
    ''' Dispatches on winProps.iSeriesID to one helper per series group, checked in this order: 19
    ''' and 24; then 2, 6 and 23; then 5 and 21; then 4 and 22; then 18; then 1. The groups share no
    ''' ID, so at most one helper runs, and any other series ID returns an empty string. Each helper
    ''' receives the current Rc and returns the value to keep.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1001(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '`````````````````````````````````````````````````````````````````````````````````
        Dim winProps As New WindowInfo_WNAIV1001(oWindow)

        'Instruction: [Frame IG (M-SERIES)]  - GUI Object 76142
        Dim bResult As Boolean = (winProps.iSeriesID = 19) OrElse _
            (winProps.iSeriesID = 24)
        ' Series 19 or 24 goes to the helper that can set "G".
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76142(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If

        'Instruction: [Frame IG (H-SERIES)]  - GUI Object 76143
        bResult = (winProps.iSeriesID = 2) OrElse _
            (winProps.iSeriesID = 6) OrElse _
            (winProps.iSeriesID = 23)
        ' Series 2, 6 or 23 goes to R76144, which can set "F".
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76144(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If

        'Instruction: [Frame Pocket (H-SERIES)]  - GUI Object 76145
        bResult = (winProps.iSeriesID = 5) OrElse _
            (winProps.iSeriesID = 21)
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76146(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If

        'Instruction: [Frame IG (V-SERIES)]  - GUI Object 76148
        bResult = (winProps.iSeriesID = 4) OrElse _
            (winProps.iSeriesID = 22)
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76149(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If


        'Instruction: [F-Series Vinyl Lift] - GUI Object 76156
        bResult = (winProps.iSeriesID = 18)
        ' Series 18 and series 1 each have their own helper; as with the groups above, the
        ' helper's return value replaces Rc.
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76157(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If

        'Instruction: [F-Series Wood Lift] - GUI Object 76154
        bResult = (winProps.iSeriesID = 1)
        If bResult Then
            Rc = GetWindowInstructionValue_Case1001_R76155(AssemblyID, InstructionID, Rc, oRule, winProps)
        End If

        Return Rc
    End Function 'End GetWindowInstructionValue_Case1001

    ' Instruction: [Frame IG (M-SERIES)]  - GUI Object 76142
    Private Function GetWindowInstructionValue_Case1001_R76142(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        '`````````````````````````````````````````````````````````````````````````````````
        Dim lookupResult As String = String.Empty

        ' Sets "G" only for iPType 24 with a frame width of at most 70.375 and a frame height of
        ' at most 81.188. Both limits are inclusive, so a width of 70.375 passes and 70.4 does
        ' not. AndAlso skips the size checks when iPType is not 24, and a failed test returns rc
        ' as it was passed in.
        Dim bResult As Boolean = (winProps.iPType = 24) AndAlso (winProps.DV1_FrameWidthValue <= 70.375F)
        bResult = bResult AndAlso _
            (winProps.DV2_FrameHeightValue <= 81.188F)
        If bResult Then
            lookupResult = "G"
            rc = lookupResult

            AddHistoryLogEntryStandardValueRule(76141, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "G")
        End If


        Return rc
    End Function 'End GetWindowInstructionValue_Case1001_R76142

    ' Instruction: [Frame IG (H-SERIES)]  - GUI Object 76143
    Private Function GetWindowInstructionValue_Case1001_R76144(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        ' This uses the same iPType test and size limits as the M-series helper, but sets "F". For
        ' iPType 24, width 68 and height 80 the result is "F"; a height of 81.2 exceeds 81.188 and
        ' leaves rc unchanged.
        Dim lookupResult As String = String.Empty
        Dim bResult As Boolean = (winProps.iPType = 24) AndAlso (winProps.DV1_FrameWidthValue <= 70.375F)
        bResult = bResult AndAlso _
               (winProps.DV2_FrameHeightValue <= 81.188F)
        If bResult Then
            lookupResult = "F"
            rc = lookupResult

            AddHistoryLogEntryStandardValueRule(76143, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "F")
        End If

        Return rc
    End Function 'End GetWindowInstructionValue_Case1001_R76144
#End Region 'GetWindowInstructionValue_Case functions
End Class
