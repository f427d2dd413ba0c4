' Computes additive bill-of-materials values for windows, rule by rule. A dispatcher reads the
' jamb-width answers to pick one of two sub-rules, and each sub-rule adds fixed amounts to a
' running string total according to which frame-width custom conditions hold. Custom conditions
' are computed lazily and stored on the window info object in paired CF_ and CFNotSet_ fields, so
' once a flag is cleared its stored result is reused instead of re-running the condition. Every
' addition parses the running total and the amount as Single, writes the sum back as text and
' records a history entry with the rule id. A separate routine for case 1011 builds a rule context
' for a window and returns "0" by default or "900" for series 19 or 24, logging each value it
' sets.
Option Strict Off
Option Explicit On

Imports ZALDETIA.DataLayer
Imports ZALDETIA.Interface.PKControlInterfaceLib
Imports WeltaRia
Imports ZALDETIA.ProductKnowledge.CSTables

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Methods"

    ''' <summary>
    ''' Dispatcher for rule 76361. It receives the running value rc and returns it after at most one
    ''' of two sub-rules has added to it (see the trace on the second condition). Both conditions
    ''' read the jamb width answer, and sometimes the other jamb extension width answer, through
    ''' CSRuleVariableValue, passing the same oRule each time.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1004_R76361(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1004, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' oRule's main properties are set to 76362 before the first condition, and to 76367 before
        ' the second. Each condition's CSRuleVariableValue calls and the sub-rule it then calls
        ' therefore receive oRule carrying the id of the rule being evaluated.
        oRule.SetMainProperties(76362, 0, 0, 0, 0, 0)

        ' True when the jamb width is one of the three listed answers. It is also true when the
        ' jamb width is "Other (Jamb Extension Included)" and the extension width is "9 1/4"
        ' (Extended to Interior)". The sub-rule's result replaces rc, so its additions build on
        ' the caller's value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "5 3/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "6 5/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"))) Then

            rc = GetWindowInstructionValue_Case1004_R76362(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The ordering matters: this reset must come after the first sub-rule returns, so that
        ' sub-rule sees 76362 rather than 76367.
        oRule.SetMainProperties(76367, 0, 0, 0, 0, 0)

        ' Written as the negation of the first condition: the jamb width is none of the four
        ' listed answers, or it is the "Other" answer while the extension width is not 9 1/4". If
        ' CSRuleVariableValue gives the same answer for the same variable on each call, exactly
        ' one sub-rule runs. For example, "Other (Jamb Extension Included)" with "9 1/4" (Extended
        ' to Interior)" reaches only 76362, and with any other extension reaches only 76367.
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "6 5/8""") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "5 3/8""")) OrElse (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) Then
            rc = GetWindowInstructionValue_Case1004_R76367(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Sub-rule 76362 adds 30, 40, 45 and 60 to rc in four independent blocks, keyed to frame
    ''' widths 4–6, 7–8, 9–10 and 12. The blocks do not exclude each other, so each block whose
    ''' condition holds adds its amount. For example, rc "0" with widths 5 and 12 both true becomes
    ''' 0 + 30 + 60 = 90.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1004_R76362(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1004, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' stringValue holds the amount of the current block, and singleTotal/singleCurrent receive
        ' the parsed running total and amount. All are reused block after block.
        Dim stringValue As String = String.Empty
        Dim singleTotal As Single = 0, singleCurrent As Single = 0

        ' Lazy cache: an isCallFrameWidth(n) condition is run through CustomCondition only while
        ' its CFNotSet_ flag is True. The flag is then cleared, so later checks on the same
        ' winProps read the stored CF_ value.
        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = Me.CustomCondition("isCallFrameWidth(4)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        ' Whenever the CFNotSet flag is True, this whole Or is True, so the inner check alone
        ' decides. Width 5 is therefore evaluated whenever it is still unset, whatever width 4
        ' returned.
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CFNotSet_isCallFrameWidth5) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = Me.CustomCondition("isCallFrameWidth(5)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
        End If
        ' Same pattern for width 6. After this block, widths 4, 5 and 6 are all resolved, so the
        ' test below reads only stored results.
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CFNotSet_isCallFrameWidth6) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = Me.CustomCondition("isCallFrameWidth(6)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
        End If
        ' Adds 30 when any of widths 4, 5 or 6 holds.
        If ((winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6)) Then
            stringValue = "30"

            ' Accumulation step shared by every block. FormatAsSingle parses rc into singleTotal.
            ' On success the amount is parsed into singleCurrent, and the sum is written back
            ' through SingleToString; for example, rc "30" plus "40" gives 70.
            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    ' Reached only if the literal amount fails to parse. rc is then replaced by
                    ' the amount rather than summed with it.
                    rc = stringValue
                End If
            Else
                ' When rc cannot be parsed, an empty rc becomes an error text built from m_sError
                ' with this block's rule id and "add to". A non-empty, non-numeric rc is kept
                ' unchanged and nothing is added.
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76360", "add to")
                End If
            End If
            ' Logged whether or not the addition succeeded. The entry records rule 76360, the
            ' resulting rc and the amount "30" as text.
            AddHistoryLogEntryStandardValueRule(76360, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "30")
        End If

        If (winProps.CFNotSet_isCallFrameWidth7) Then
            winProps.CF_isCallFrameWidth7 = Me.CustomCondition("isCallFrameWidth(7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        ' Width 8 is resolved whenever it is still unset, by the same pattern used for width 5
        ' above.
        If (winProps.CF_isCallFrameWidth7) Or (winProps.CFNotSet_isCallFrameWidth8) Then
            If (winProps.CFNotSet_isCallFrameWidth8) Then
                winProps.CF_isCallFrameWidth8 = Me.CustomCondition("isCallFrameWidth(8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
        End If
        ' Adds 40 under rule 76363 when width 7 or 8 holds, independently of the first band.
        If ((winProps.CF_isCallFrameWidth7) Or (winProps.CF_isCallFrameWidth8)) Then
            stringValue = "40"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76363", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76363, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "40")
        End If

        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = Me.CustomCondition("isCallFrameWidth(9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If (winProps.CF_isCallFrameWidth9) Or (winProps.CFNotSet_isCallFrameWidth10) Then
            If (winProps.CFNotSet_isCallFrameWidth10) Then
                winProps.CF_isCallFrameWidth10 = Me.CustomCondition("isCallFrameWidth(10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
        End If
        ' Adds 45 under rule 76364 for width 9 or 10.
        If ((winProps.CF_isCallFrameWidth9) Or (winProps.CF_isCallFrameWidth10)) Then
            stringValue = "45"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76364", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76364, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "45")
        End If

        ' Width 12 has no partner condition in this rule, so a single lazy check resolves it.
        If (winProps.CFNotSet_isCallFrameWidth12) Then
            winProps.CF_isCallFrameWidth12 = Me.CustomCondition("isCallFrameWidth(12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Adds 60 under rule 76365. Only widths 4–10 and 12 are tested in this sub-rule.
        If (winProps.CF_isCallFrameWidth12) Then
            stringValue = "60"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76365", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76365, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "60")
        End If
        ' Returns the accumulated value. If no condition held, rc comes back exactly as it was
        ' passed in.
        Return rc

    End Function

    ''' <summary>
    ''' Sub-rule 76367 uses the same cache and accumulation pattern as 76362, but with two wider
    ''' bands: 120 for widths 4 to 8, and 180 for widths 9, 10 or 12. Both bands can apply to one
    ''' window; for example, rc "0" with widths 8 and 9 true yields 300.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1004_R76367(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1004, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim stringValue As String = String.Empty
        Dim singleTotal As Single = 0, singleCurrent As Single = 0
        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = Me.CustomCondition("isCallFrameWidth(4)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CFNotSet_isCallFrameWidth5) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = Me.CustomCondition("isCallFrameWidth(5)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CFNotSet_isCallFrameWidth6) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = Me.CustomCondition("isCallFrameWidth(6)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
        End If
        ' Widths 7 and 8 join the first band here, whereas 76362 treats them as a band of their
        ' own. Each is still evaluated only while its flag is unset.
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6) Or (winProps.CFNotSet_isCallFrameWidth7) Then
            If (winProps.CFNotSet_isCallFrameWidth7) Then
                winProps.CF_isCallFrameWidth7 = Me.CustomCondition("isCallFrameWidth(7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth7 = False
            End If
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6) Or (winProps.CF_isCallFrameWidth7) Or (winProps.CFNotSet_isCallFrameWidth8) Then
            If (winProps.CFNotSet_isCallFrameWidth8) Then
                winProps.CF_isCallFrameWidth8 = Me.CustomCondition("isCallFrameWidth(8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
        End If
        ' Adds 120 under rule 76366 when any of widths 4–8 holds. As in every block, a non-empty,
        ' non-numeric rc passes through unchanged.
        If ((winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6) Or (winProps.CF_isCallFrameWidth7) Or (winProps.CF_isCallFrameWidth8)) Then
            stringValue = "120"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76366", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76366, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "120")
        End If

        ' The second band starts its own chain. Conditions already resolved earlier on this
        ' winProps are not re-run.
        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = Me.CustomCondition("isCallFrameWidth(9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If (winProps.CF_isCallFrameWidth9) Or (winProps.CFNotSet_isCallFrameWidth10) Then
            If (winProps.CFNotSet_isCallFrameWidth10) Then
                winProps.CF_isCallFrameWidth10 = Me.CustomCondition("isCallFrameWidth(10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
        End If
        ' Width 12 belongs to the second band here and is resolved after 9 and 10.
        If (winProps.CF_isCallFrameWidth9) Or (winProps.CF_isCallFrameWidth10) Or (winProps.CFNotSet_isCallFrameWidth12) Then
            If (winProps.CFNotSet_isCallFrameWidth12) Then
                winProps.CF_isCallFrameWidth12 = Me.CustomCondition("isCallFrameWidth(12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth12 = False
            End If
        End If
        ' Adds 180 under rule 76368 when width 9, 10 or 12 holds.
        If ((winProps.CF_isCallFrameWidth9) Or (winProps.CF_isCallFrameWidth10) Or (winProps.CF_isCallFrameWidth12)) Then
            stringValue = "180"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76368", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76368, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "180")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Sub-rule 76379 has four bands like 76362, with larger amounts: 45 for widths 4–6, 60 for
    ''' 7–8, 90 for 9–10 and 120 for 12. These are logged under rules 76378, 76380, 76381 and 76382.
    ''' For example, rc "15" with only width 10 true becomes 105.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1004_R76379(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1004, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim stringValue As String = String.Empty
        Dim singleTotal As Single = 0, singleCurrent As Single = 0

        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = Me.CustomCondition("isCallFrameWidth(4)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CFNotSet_isCallFrameWidth5) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = Me.CustomCondition("isCallFrameWidth(5)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CFNotSet_isCallFrameWidth6) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = Me.CustomCondition("isCallFrameWidth(6)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
        End If
        ' Adds 45 under rule 76378 when any of widths 4–6 holds.
        If ((winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6)) Then
            stringValue = "45"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76378", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76378, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "45")
        End If

        If (winProps.CFNotSet_isCallFrameWidth7) Then
            winProps.CF_isCallFrameWidth7 = Me.CustomCondition("isCallFrameWidth(7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If (winProps.CF_isCallFrameWidth7) Or (winProps.CFNotSet_isCallFrameWidth8) Then
            If (winProps.CFNotSet_isCallFrameWidth8) Then
                winProps.CF_isCallFrameWidth8 = Me.CustomCondition("isCallFrameWidth(8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
        End If
        ' Adds 60 under rule 76380 for width 7 or 8. It is independent of the band above, so both
        ' can apply.
        If ((winProps.CF_isCallFrameWidth7) Or (winProps.CF_isCallFrameWidth8)) Then
            stringValue = "60"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76380", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76380, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "60")
        End If

        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = Me.CustomCondition("isCallFrameWidth(9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If (winProps.CF_isCallFrameWidth9) Or (winProps.CFNotSet_isCallFrameWidth10) Then
            If (winProps.CFNotSet_isCallFrameWidth10) Then
                winProps.CF_isCallFrameWidth10 = Me.CustomCondition("isCallFrameWidth(10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
        End If
        ' Adds 90 under rule 76381 for width 9 or 10.
        If ((winProps.CF_isCallFrameWidth9) Or (winProps.CF_isCallFrameWidth10)) Then
            stringValue = "90"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76381", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76381, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "90")
        End If

        If (winProps.CFNotSet_isCallFrameWidth12) Then
            winProps.CF_isCallFrameWidth12 = Me.CustomCondition("isCallFrameWidth(12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Adds 120 under rule 76382 for width 12, independently of the other bands.
        If (winProps.CF_isCallFrameWidth12) Then
            stringValue = "120"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76382", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76382, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "120")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Sub-rule 76419 uses the same widths and amounts as 76379 (45, 60, 90, 120), but logs under
    ''' rules 76418, 76420, 76421 and 76422. Changing an amount in one of the two does not change
    ''' the other.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1004_R76419(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1004, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim stringValue As String = String.Empty
        Dim singleTotal As Single = 0, singleCurrent As Single = 0

        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = Me.CustomCondition("isCallFrameWidth(4)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CFNotSet_isCallFrameWidth5) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = Me.CustomCondition("isCallFrameWidth(5)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
        End If
        If (winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CFNotSet_isCallFrameWidth6) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = Me.CustomCondition("isCallFrameWidth(6)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
        End If
        ' Adds 45 under rule 76418. If rc is empty and cannot be parsed, the error text names
        ' 76418.
        If ((winProps.CF_isCallFrameWidth4) Or (winProps.CF_isCallFrameWidth5) Or (winProps.CF_isCallFrameWidth6)) Then
            stringValue = "45"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76418", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76418, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "45")
        End If

        If (winProps.CFNotSet_isCallFrameWidth7) Then
            winProps.CF_isCallFrameWidth7 = Me.CustomCondition("isCallFrameWidth(7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If (winProps.CF_isCallFrameWidth7) Or (winProps.CFNotSet_isCallFrameWidth8) Then
            If (winProps.CFNotSet_isCallFrameWidth8) Then
                winProps.CF_isCallFrameWidth8 = Me.CustomCondition("isCallFrameWidth(8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
        End If
        ' Adds 60 under rule 76420 for width 7 or 8.
        If ((winProps.CF_isCallFrameWidth7) Or (winProps.CF_isCallFrameWidth8)) Then
            stringValue = "60"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76420", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76420, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "60")
        End If

        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = Me.CustomCondition("isCallFrameWidth(9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If (winProps.CF_isCallFrameWidth9) Or (winProps.CFNotSet_isCallFrameWidth10) Then
            If (winProps.CFNotSet_isCallFrameWidth10) Then
                winProps.CF_isCallFrameWidth10 = Me.CustomCondition("isCallFrameWidth(10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
        End If
        ' Adds 90 under rule 76421 for width 9 or 10.
        If ((winProps.CF_isCallFrameWidth9) Or (winProps.CF_isCallFrameWidth10)) Then
            stringValue = "90"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76421", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76421, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "90")
        End If

        If (winProps.CFNotSet_isCallFrameWidth12) Then
            winProps.CF_isCallFrameWidth12 = Me.CustomCondition("isCallFrameWidth(12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Adds 120 under rule 76422 for width 12. Widths 4–10 and 12 are the only conditions this
        ' sub-rule reads.
        If (winProps.CF_isCallFrameWidth12) Then
            stringValue = "120"

            If FormatAsSingle(rc, singleTotal) Then
                If FormatAsSingle(stringValue, singleCurrent) Then
                    singleTotal = singleTotal + singleCurrent
                    rc = SingleToString(singleTotal)
                Else
                    rc = stringValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76422", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76422, rc, AssemblyID, InstructionID, -1, -1, 4, 2, "120")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Value for case 1011. It builds a BOMRule carrying the window, its parent wrapping and its
    ''' grille app, wraps the window in WindowInfo_WNAIV1011, then sets the value in two steps. The
    ''' later step overwrites the earlier one, so the last matching block decides the returned text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1011(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oRule As BOMRule
        Dim sValue As String = String.Empty

        Dim oParentWindow As AWindow = SourceWindow
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oParentGrilleapp As AGrilleApp = Nothing

        ' SourceWindow's members are read directly, so it must not be Nothing when this method is
        ' called.
        oParentWrapping = oParentWindow.ParentWrapping
        oParentGrilleapp = oParentWindow.Grilleapp

        oRule = New BOMRule()
        oRule.Window = oParentWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oParentGrilleapp

        Dim sXMLValue As String = String.Empty
        ' The series id tested below is read from winProps, which is built from the same window.
        Dim winProps As WindowInfo_WNAIV1011 = New WindowInfo_WNAIV1011(oParentWindow)

        ' criteriaMet starts True, so the first block always runs and sets the default "0" under
        ' rule 76301. Every call therefore logs at least one history entry.
        Dim criteriaMet As Boolean = True

        If criteriaMet Then

            'Simply Complement of the WNIS (1010)

            sXMLValue = "0"

            sValue = sXMLValue

            AddHistoryLogEntryStandardValueRule(76301, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create, BomHistoryTargets.Count, "0")
        End If

        '***Market Series - 19 or 24***

        criteriaMet = (winProps.iSeriesID = 19)

        ' criteriaMet becomes True for iSeriesID 19; otherwise 24 is checked. For example, series
        ' 19 or 24 returns "900" and logs both 76301 and 76490. Any other series returns "0" with
        ' only 76301 logged.
        If Not criteriaMet Then
            criteriaMet = (winProps.iSeriesID = 24)
        End If

        If criteriaMet Then

            '**This Script Simply Complements the WNAIV (1004).**

            sXMLValue = "900"

            sValue = sXMLValue

            AddHistoryLogEntryStandardValueRule(76490, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create, BomHistoryTargets.Count, "900")
        End If

        ' Returns "0" or "900" as text. Unlike the 1004 sub-rules, this value replaces rather than
        ' adds to a running total.
        Return sValue

    End Function

#End Region

End Class
