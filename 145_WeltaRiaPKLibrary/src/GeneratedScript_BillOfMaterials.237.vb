' Builds the numeric instruction value for window BOM instructions. A running string rc passes
' from rule method to rule method, and each method adds fixed amounts to it whenever its condition
' holds. GetWindowInstructionValue_Case1007 seeds rc with "0" and, for certain series IDs, hands
' it to the R76463 method. That method adds amounts by call-frame height and then chains to
' further rule methods, which are gated by question answers read through CSRuleVariableValue on a
' shared BOMRule. CustomCondition results for call-frame heights are cached on the shared
' window-info object through CF_ and CFNotSet_ pairs, so methods receiving the same object reuse
' them. Each addition is logged through AddHistoryLogEntryStandardValueRule.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <param name="rc">Running Concatenation of Instruction Value (InstructionValue)</param>
    ''' <param name="oRule">BOM RuleManager Object</param>
    ''' <param name="winProps">Window Properties Object</param>
    ''' <param name="oAttributes">BOM Lookup Routine Attributes Class (Properties)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1025_R76577(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1025, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' buffer holds the amount that a satisfied condition adds; a receives the parsed running
        ' total and b the parsed amount.
        Dim buffer As String = String.Empty
        Dim a, b As Single

        ' Both accumulators start at zero on every call, so nothing carries over from an earlier
        ' invocation.
        a = 0.0 : b = 0.0

        ' CustomCondition runs only while the CFNotSet flag is still True. Clearing the flag after
        ' storing the result means later rule methods receiving the same winProps read the cached
        ' CF_ value instead of re-evaluating the condition.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            Dim rslt_isCallFrameHeight6 As Boolean = False
            rslt_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight6 = rslt_isCallFrameHeight6
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        ' The heights 6, 6.8 and 6.10 form one OR group, tested in that order. A later height is
        ' evaluated and cached only when every earlier one was False, so if height 6 holds, the
        ' CFNotSet flags for 6.8 and 6.10 stay set.
        Dim bCondition As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                Dim rslt_isCallFrameHeight68 As Boolean = False
                rslt_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight68 = rslt_isCallFrameHeight68
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight68
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                Dim rslt_isCallFrameHeight610 As Boolean = False
                rslt_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight610 = rslt_isCallFrameHeight610
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight610
        End If
        ' Addition step: when rc parses as a Single, buffer is parsed and added, and rc becomes
        ' the formatted sum. If the amount itself cannot be parsed, rc is replaced by the amount.
        ' If rc is non-numeric but non-empty, it is left untouched. If rc is empty, it becomes an
        ' m_sError message naming the rule id and "add to". Example: rc "0" with this group true
        ' gives 0 + 45, so rc becomes SingleToString(45).
        If bCondition Then
            buffer = "45"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76576", "add to")
            End If
            ' The history entry is written whenever the group holds, even if rc stayed non-numeric
            ' or became the error text. It records rule 76576, the resulting rc and the amount
            ' "45".
            AddHistoryLogEntryStandardValueRule(76576, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "45")
        End If
        ' The height-8 test is independent of the 6/6.8/6.10 group. Both can add, so a window
        ' satisfying height 6 and height 8 would receive 45 + 60 on top of rc.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            Dim rslt_isCallFrameHeight8 As Boolean = False
            rslt_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight8 = rslt_isCallFrameHeight8
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' Example: rc "10", the 6 group false and height 8 true gives 10 + 60, so the method
        ' returns the string form of 70.
        If winProps.CF_isCallFrameHeight8 Then
            buffer = "60"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76578", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76578, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "60")
        End If
        ' rc comes back unchanged when neither the height group nor height 8 holds.
        Return rc
    End Function
    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="SourceWindow">The Window</param>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <returns><c>String</c></returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1007(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Declare BOM API Objects
        Dim oWindow As WeltaRia.AWindow
        ' oWrapping and oApp are taken from the source window below and attached to oRule for the
        ' question-variable lookups in the chained rule methods.
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oApp As WeltaRia.AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim rc As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oApp = Nothing

        ' The BOMRule is filled with the window, its parent wrapping and its app before any rule
        ' method runs, because every CSRuleVariableValue call in the chain receives this same
        ' oRule.
        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp


        ' lcValue carries the seed value into rc.
        Dim lcValue As String = String.Empty

        'Initialize Window Information object
        Dim winProps As New WindowInfo_WNAIV1007(oWindow)
        'Initialize the Rule Attributes Class (Properties)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Set value based on Window Attributes and Calculated Fields
        If True Then
            ' The seed block always runs. It makes rc the numeric string "0", so that the later
            ' FormatAsSingle additions have a base to add to instead of producing the empty-string
            ' error message. The seed is logged as an init action for rule 76305.
            lcValue = "0"
            rc = lcValue
            AddHistoryLogEntryStandardValueRule(76305, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.init, BomHistoryTargets.RuleValue, "0")
        End If

        'Condition based on Window Attributes and Calculated Fields
        If ((winProps.iSeriesID = 5) OrElse _
            (winProps.iSeriesID = 4) OrElse _
            (winProps.iSeriesID = 2) OrElse _
            (winProps.iSeriesID = 6) OrElse _
            (winProps.iSeriesID = 21) OrElse _
            (winProps.iSeriesID = 22) OrElse _
            (winProps.iSeriesID = 23)) Then
            ' Only series IDs 2, 4, 5, 6, 21, 22 and 23 reach the rule chain. For any other
            ' series, for example 3, the method returns the seed "0".
            rc = GetWindowInstructionValue_Case1007_R76463(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76463 
        End If

        'Return all concatenations of value
        Return rc
    End Function
    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <param name="rc">Running Concatenation of Instruction Value (InstructionValue)</param>
    ''' <param name="oRule">BOM RuleManager Object</param>
    ''' <param name="winProps">Window Properties Object</param>
    ''' <param name="oAttributes">BOM Lookup Routine Attributes Class (Properties)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1007_R76463(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1007, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' buffer holds the amount to add, a the parsed running total and b the parsed amount.
        Dim buffer As String = String.Empty
        Dim a, b As Single

        a = 0.0 : b = 0.0

        ' Cached evaluation of height 6: the condition is computed once per winProps, and later
        ' rule methods in this chain, such as the R76506 method, reuse the stored result.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            Dim rslt_isCallFrameHeight6 As Boolean = False
            rslt_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight6 = rslt_isCallFrameHeight6
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        ' OR group over heights 6, 6.8 and 6.10. Each later height is evaluated only when the
        ' earlier ones were False.
        Dim bCondition As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                Dim rslt_isCallFrameHeight68 As Boolean = False
                rslt_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight68 = rslt_isCallFrameHeight68
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight68
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                Dim rslt_isCallFrameHeight610 As Boolean = False
                rslt_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight610 = rslt_isCallFrameHeight610
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight610
        End If
        ' Adds 250 when any height in the group holds. Example: rc "0" becomes the string form of
        ' 250.
        If bCondition Then
            buffer = "250"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76462", "add to")
            End If
            ' The history entry is written whenever the group holds, recording rule 76462, the new
            ' rc and the amount "250".
            AddHistoryLogEntryStandardValueRule(76462, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "250")
        End If
        ' Height 8 is checked separately from the group above, so both amounts can apply. Example:
        ' rc "0" with height 6 and height 8 both true gives 0 + 250 + 313 = 563.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            Dim rslt_isCallFrameHeight8 As Boolean = False
            rslt_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight8 = rslt_isCallFrameHeight8
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' Adds 313 for height 8 and logs it under rule 76465.
        If winProps.CF_isCallFrameHeight8 Then
            buffer = "313"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76465", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76465, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "313")
        End If
        ' oRule is pointed at rule 76467 before its question lookups. The chained methods call
        ' SetMainProperties again with their own ids and 1007 in the third argument, so each guard
        ' here resets oRule before reading answers.
        oRule.SetMainProperties(76467, 0, 0, 0, 0, 0)
        ' Guard for the R76467 method: the interior frame material answer must be "PVC Capped
        ' Inside" or "Aluminum Interior". The same RuleVariable is looked up a second time only
        ' when the first comparison fails.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Interior Frame Material")) = "PVC Capped Inside") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Interior Frame Material")) = "Aluminum Interior") Then
            ' Each chained method receives the total produced by the previous steps and returns
            ' the new total. The order of these calls therefore fixes the order of additions and
            ' history entries.
            rc = GetWindowInstructionValue_Case1007_R76467(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76467 
        End If
        oRule.SetMainProperties(76506, 0, 0, 0, 0, 0)
        ' Guard for the R76506 method: the jamb width must be "Other (Jamb Extension Included)".
        ' In addition, the extension answer must be the 8 1/4" or 9 1/4" interior extension, or
        ' "Custom" with an overall width of exactly 8.25 or 9.25. CDbl is reached only for
        ' "Custom" answers; 8.25 and 9.25 are exact in binary, so the equality test can match.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "Custom" _
                AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.Window, "Frame", "Custom Jamb Overall Width"))) = 8.25) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "Custom" _
                AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.Window, "Frame", "Custom Jamb Overall Width"))) = 9.25) Then
            rc = GetWindowInstructionValue_Case1007_R76506(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76506 
        End If

        ' oRule is repointed at rule 76557 before the security bar lookup.
        oRule.SetMainProperties(76557, 0, 0, 0, 0, 0)
        ' Guard for the R76557 method: the security bar answer must be exactly "Security Bar".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_SecurityBarAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_Hardware_SecurityBarAnswer, RuleSections.Window, "Hardware", "Security Bar")) = "Security Bar") Then
            rc = GetWindowInstructionValue_Case1007_R76557(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76557 
        End If
        ' oRule is repointed at rule 76565 before the operating-panel lookups.
        oRule.SetMainProperties(76565, 0, 0, 0, 0, 0)
        ' Guard for the R76565 method: any of four left-side or left-and-right operating-panel
        ' answers qualifies. The lookup is repeated for each comparison until one matches.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            rc = GetWindowInstructionValue_Case1007_R76565(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76565 
        End If

        ' oRule is repointed at rule 76580 before the brickmould or nail fin lookup.
        oRule.SetMainProperties(76580, 0, 0, 0, 0, 0)
        ' Guard for the R76580 method: the answer must be "Nail Fin Only".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only") Then
            rc = GetWindowInstructionValue_Case1007_R76580(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 'Get value for 76580 
        End If

        ' Returns the total accumulated across the height amounts and every chained rule that
        ' applied.
        Return rc
    End Function
    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <param name="rc">Running Concatenation of Instruction Value (InstructionValue)</param>
    ''' <param name="oRule">BOM RuleManager Object</param>
    ''' <param name="winProps">Window Properties Object</param>
    ''' <param name="oAttributes">BOM Lookup Routine Attributes Class (Properties)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1007_R76467(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1007, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' buffer holds the amount to add, a the parsed running total and b the parsed amount.
        Dim buffer As String = String.Empty
        Dim a, b As Single

        a = 0.0 : b = 0.0

        ' Rule 76466 is set with 1007 in the third argument before the jamb-width lookups.
        oRule.SetMainProperties(76466, 0, 1007, 0, 0, 0)
        ' Adds 30 when the jamb width is 5 3/8", 6 5/8" or the standard 7 1/4". It also adds 30
        ' when the width is "Other (Jamb Extension Included)" with the 9 1/4" interior extension.
        ' Example: rc "250" becomes the string form of 280.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "5 3/8""") _
      OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "6 5/8""") _
      OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") _
      OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
            buffer = "30"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76466", "add to")
            End If
            ' The history entry is written whenever the 30 is applied, recording rule 76466 with
            ' the resulting rc.
            AddHistoryLogEntryStandardValueRule(76466, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "30")
        End If
        ' Rule 76468 is set before the second jamb-width test, so the lookups below run against
        ' this id.
        oRule.SetMainProperties(76468, 0, 1007, 0, 0, 0)
        ' Adds 60 when the jamb width is none of the four values above, or is "Other" without the
        ' 9 1/4" extension. Given consistent lookup answers, this is the exact complement of the
        ' earlier test, so each call adds either 30 or 60. Example: rc "250" becomes 310.
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "5 3/8""") _
     AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") _
     AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") _
     AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "6 5/8""")) _
     OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
     AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")) Then
            buffer = "60"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76468", "add to")
            End If
            ' The history entry is written whenever the 60 is applied, recording rule 76468 with
            ' the resulting rc.
            AddHistoryLogEntryStandardValueRule(76468, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "60")
        End If

        ' Returns rc with exactly one of the two jamb-width amounts added.
        Return rc
    End Function
    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <param name="rc">Running Concatenation of Instruction Value (InstructionValue)</param>
    ''' <param name="oRule">BOM RuleManager Object</param>
    ''' <param name="winProps">Window Properties Object</param>
    ''' <param name="oAttributes">BOM Lookup Routine Attributes Class (Properties)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1007_R76506(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1007, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' buffer holds the amount to add, a the parsed running total and b the parsed amount.
        Dim buffer As String = String.Empty
        Dim a, b As Single

        a = 0.0 : b = 0.0

        ' Reuses the height-6 result cached by earlier rule methods on the same winProps.
        ' CustomCondition runs here only if no earlier method evaluated it.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            Dim rslt_isCallFrameHeight6 As Boolean = False
            rslt_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight6 = rslt_isCallFrameHeight6
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        ' Same 6/6.8/6.10 OR group as the R76463 method. Conditions skipped there through
        ' short-circuiting may be evaluated and cached here for the first time.
        Dim bCondition As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                Dim rslt_isCallFrameHeight68 As Boolean = False
                rslt_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight68 = rslt_isCallFrameHeight68
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight68
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                Dim rslt_isCallFrameHeight610 As Boolean = False
                rslt_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CF_isCallFrameHeight610 = rslt_isCallFrameHeight610
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCondition = winProps.CF_isCallFrameHeight610
        End If
        ' Adds 45 when the height group holds. Example: a running total of 280 becomes 325.
        If bCondition Then
            buffer = "45"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76505", "add to")
            End If
            ' The history entry is written whenever the 45 is applied, recording rule 76505 with
            ' the resulting rc.
            AddHistoryLogEntryStandardValueRule(76505, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "45")
        End If
        ' Height 8 is checked independently, reusing its cached result from the R76463 method when
        ' available.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            Dim rslt_isCallFrameHeight8 As Boolean = False
            rslt_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CF_isCallFrameHeight8 = rslt_isCallFrameHeight8
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' Adds 60 for height 8 and logs it under rule 76507. Both this amount and the 45 can apply
        ' on the same call.
        If winProps.CF_isCallFrameHeight8 Then
            buffer = "60"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76507", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76507, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "60")
        End If

        ' Returns rc, unchanged if no height condition matched.
        Return rc
    End Function
    ''' <summary>
    ''' Returns the Instruction Value (InstructionValue property) that will be assigned to the Window Instruction.
    ''' </summary>
    ''' <param name="AssemblyID">Assembly Database ID</param>
    ''' <param name="InstructionID">Instruction ID</param>
    ''' <param name="rc">Running Concatenation of Instruction Value (InstructionValue)</param>
    ''' <param name="oRule">BOM RuleManager Object</param>
    ''' <param name="winProps">Window Properties Object</param>
    ''' <param name="oAttributes">BOM Lookup Routine Attributes Class (Properties)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetWindowInstructionValue_Case1007_R76557(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1007, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' buffer holds the amount to add, a the parsed running total and b the parsed amount.
        Dim buffer As String = String.Empty
        Dim a, b As Single

        ' Both accumulators start at zero on every call.
        a = 0.0 : b = 0.0

        ' Rule 76556 is set with 1007 in the third argument before the operating-panel lookups.
        oRule.SetMainProperties(76556, 0, 1007, 0, 0, 0)
        ' Adds 60 for any of the three right-side operating-panel answers. The nested parentheses
        ' do not change the result: all three comparisons are joined by OrElse.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            buffer = "60"
            If FormatAsSingle(rc, a) Then
                If FormatAsSingle(buffer, b) Then
                    a += b
                    rc = SingleToString(a)
                Else
                    rc = buffer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76556", "add to")
            End If
            ' The history entry is written whenever the 60 is applied, recording rule 76556 with
            ' the resulting rc.
            AddHistoryLogEntryStandardValueRule(76556, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add, BomHistoryTargets.RuleValue, "60")
        End If

        ' Returns rc, unchanged when the panel answer is not one of the right-side values.
        Return rc
    End Function
End Class
