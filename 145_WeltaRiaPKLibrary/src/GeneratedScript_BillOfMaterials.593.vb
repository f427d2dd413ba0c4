' Builds the text of window part instructions for rule case 417 by appending literal fragments and
' instruction values read from the current assembly onto the incoming text `rc`, then returning
' the result. After each fragment is added, a history entry is written that records the running
' text, so the log shows how the final string grew. `winProps` supplies stored answers and caches
' a custom condition through a not-set flag. `oRule` is re-stamped with a rule id before each
' answer comparison. In the handle-finish method the prefix literal replaces `rc` first, and any
' finish code is then appended after it.
Imports ZALDETIA.DataDictionary
Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports CslaGenerator.Attributes
Imports ZALDETIA.Components

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


    ''' <summary>
    ''' Appends the noble panel #3 cut-out size as "width" X height" to `rc`. For example, if `rc`
    ''' is "Cut " and the lookups give "10" and "20", the result is "Cut 10" X 20". `rc` is passed
    ''' ByVal, so the caller must use the returned string because its own variable is not changed.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66700(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Holds each fragment before it is appended, so the same value can be both added to `rc`
        ' and named in the history entry.
        Dim rv As String = String.Empty


        ' Set to True just before the test, so the block below runs on every call; the True check
        ' only mirrors the shape of the conditional cases further down.
        Dim doCase As Boolean = True

        If doCase = True Then

            ' Fetches the named instruction value from the assembly being processed. The result is
            ' appended as returned, so an empty value adds nothing except its history entry.
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Cut Out Width")
            rc += rv
            ' Logs rule 66697 with `rc` as it stands after the append, together with the lookup
            ' routine's label and both arguments it was given. This lets the history show where
            ' the value came from, not just what it was.
            AddHistoryLogEntryVirtualFunctionRule(66697, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel #3 Cut Out Width"})
            ' VB doubles a quote inside a literal, so this fragment is a double-quote character
            ' (an inch mark after the width) followed by " X ".
            rv = """ X "
            rc += rv
            ' Literal fragments use the standard-value log, which takes the literal itself instead
            ' of a routine label and argument array.
            AddHistoryLogEntryStandardValueRule(66698, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, """ X ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Cut Out Height")
            rc += rv
            ' The last entry of this method carries the complete string, since `rc` now holds both
            ' dimensions.
            AddHistoryLogEntryVirtualFunctionRule(66699, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel #3 Cut Out Height"})
        End If

        ' Returns the accumulated text, which starts with whatever the caller passed in.
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern as the panel #3 method but reads the #4 cut-out width and height, logging under
    ''' rules 66701 to 66703.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66707(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty


        Dim doCase As Boolean = True

        If doCase = True Then

            ' The value is appended directly with no unit mark; the mark comes from the literal
            ' that follows.
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Cut Out Width")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(66701, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel #4 Cut Out Width"})
            rv = """ X "
            rc += rv
            AddHistoryLogEntryStandardValueRule(66702, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, """ X ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Cut Out Height")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(66703, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel #4 Cut Out Height"})
        End If

        ' Returns `rc` with the #4 dimensions added after the caller's text.
        Return rc
    End Function

    ''' <summary>
    ''' Appends a glass description " For a thermo of W X H" and, only when the glass moulding
    ''' counts as shaped, a space and the glass shape.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66686(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty


        Dim doCase As Boolean = True

        If doCase = True Then

            ' The leading space keeps this phrase separate from text already in `rc`.
            rv = " For a thermo of "
            rc += rv
            AddHistoryLogEntryStandardValueRule(49698, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, " For a thermo of ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(49699, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Glass Width"})
            rv = " X "
            rc += rv
            ' History ids here are not in ascending order (54705 before 54704); each id simply
            ' belongs to its own fragment.
            AddHistoryLogEntryStandardValueRule(54705, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, " X ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(54704, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Glass Height"})
        End If

        ' Evaluates the custom condition only while its not-set flag is raised, then stores the
        ' result on `winProps` and lowers the flag. Later reads through this object reuse the
        ' stored result instead of evaluating again.
        If winProps.CFNotSet_IsGlassMouldingShaped Then
            ' The condition is named by string and receives the lookup attributes wrapped in a
            ' parameter object.
            winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsGlassMouldingShaped = False
        End If

        ' From here on, the cached condition alone decides whether the shape is appended.
        doCase = winProps.CF_IsGlassMouldingShaped

        If doCase = True Then

            ' Separator between the height and the shape. For example, with 30, 40 and "Round",
            ' the text ends " For a thermo of 30 X 40 Round".
            rv = " "
            rc += rv
            AddHistoryLogEntryStandardValueRule(54707, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, " ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Shape")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(54706, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Glass Shape"})
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends " For a noble panel of W X H" using the overall noble panel width and height of the
    ''' current assembly. Unlike the thermo method, nothing is conditional.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66685(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty


        Dim doCase As Boolean = True

        If doCase = True Then

            ' The leading space separates this phrase from any text the caller already put in
            ' `rc`.
            rv = " For a noble panel of "
            rc += rv
            AddHistoryLogEntryStandardValueRule(54736, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, " For a noble panel of ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel Width")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(54894, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel Width"})
            rv = " X "
            rc += rv
            AddHistoryLogEntryStandardValueRule(54775, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, " X ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel Height")
            rc += rv
            AddHistoryLogEntryVirtualFunctionRule(54914, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly", "Noble Panel Height"})
        End If

        Return rc
    End Function

    Private Function GetWindowPartInstructionValue_Case417_R86787(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty


        Dim doCase As Boolean = True

        If doCase = True Then

            ' Assigns instead of appending, so whatever text the caller passed in is discarded.
            rv = "@@@HMPKEEPER-"
            rc = rv
            ' Logged as a set action, not an append, to match the replacement above.
            AddHistoryLogEntryStandardValueRule(86785, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralSet, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "@@@HMPKEEPER-")
        End If

        ' Re-stamps `oRule` with the id of the check that follows, and 417 as in the method name,
        ' before the answer is read. Each later check repeats this with its own id.
        oRule.SetMainProperties(86788, 0, 0, 0, 417, 0)
        ' Wraps the stored finish answer in a rule variable carrying its section and display
        ' labels, then compares the returned value with one exact finish name.
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Polished Chrome")

        ' Each finish is tested in a separate If, not an ElseIf chain. Because every test compares
        ' the same answer with a different literal, at most one code is appended, as long as the
        ' lookup returns the same value each time.
        If doCase = True Then

            ' Two-letter code for the matched finish, appended directly after the prefix with no
            ' separator.
            rv = "PC"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86788, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "PC")
        End If


        ' The next finish check, stamped with its own id so its evaluation and history entry are
        ' tied to 86789.
        oRule.SetMainProperties(86789, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Satin Chrome")

        If doCase = True Then

            rv = "SC"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86789, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "SC")
        End If


        oRule.SetMainProperties(86790, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Satin Nickel")

        If doCase = True Then

            rv = "SN"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86790, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "SN")
        End If


        oRule.SetMainProperties(86791, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Polished Brass")

        If doCase = True Then

            ' Polished Brass maps to "BR" rather than initials, so the codes cannot be derived
            ' from the names and must be kept in step with this list.
            rv = "BR"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86791, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "BR")
        End If


        oRule.SetMainProperties(86792, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Antique Brass")

        If doCase = True Then

            rv = "AB"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86792, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "AB")
        End If


        oRule.SetMainProperties(86793, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Pewter")

        If doCase = True Then

            ' Pewter is a single word, so its two-letter code is chosen rather than formed from
            ' initials.
            rv = "PW"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86793, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "PW")
        End If


        oRule.SetMainProperties(86794, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Black")

        If doCase = True Then

            rv = "BK"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86794, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "BK")
        End If


        oRule.SetMainProperties(86795, 0, 0, 0, 417, 0)
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Dark Bronze")

        If doCase = True Then

            rv = "DB"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86795, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "DB")
        End If


        oRule.SetMainProperties(86796, 0, 0, 0, 417, 0)
        ' The only finish with a three-letter code.
        doCase = (CSRuleVariableValue(oRule, New RuleVariable("QV37_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, winProps.QV37_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Oil Rubbed Bronze")

        If doCase = True Then

            ' Codes differ in length, so anything reading the result cannot assume a fixed-width
            ' suffix.
            rv = "ORB"
            rc += rv
            AddHistoryLogEntryStandardValueRule(86796, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.ValueLiteralAppend, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.PartInstructionText, "ORB")
        End If

        ' If no finish matched, including an empty answer, only the prefix is returned.
        Return rc
    End Function

End Class
