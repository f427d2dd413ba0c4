' Adjusts a bill-of-materials value for one window by adding fixed amounts to a numeric string,
' choosing each amount from frame width or height conditions and from frame jamb answers. Each
' method takes the current value as rc, may change it and returns it, so the callers chain them
' and each step's result feeds the next. The shared WindowInfo_WNAIV1033 object carries pairs of
' fields: a CFNotSet_ flag and a CF_ result. Each condition is evaluated through CustomCondition
' at most once per object and then reused by every later method. R76714 filters by series and
' hands off to R76715, which routes to one of R76716, R76719 or R76723 according to the jamb
' extension answers. Every addition that is applied also writes a history entry under its own
' sub-rule number.
Imports ZALDETIA.DataServices.General

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Rule Methods"

    ''' <summary>
    ''' Tests four groups of frame width conditions in order, adding 75 for 4, 5 or 6, 90 for 7 or
    ''' 8, 120 for 9 or 10, and 150 for 12. The flag is reset between groups and each group reads
    ''' the rc left by the one before, so additions accumulate when conditions from more than one
    ''' group hold. For example, if both width 4 and width 7 were true, "1000" would become 1075 and
    ''' then 1165.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76694(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCalcIsDone As Boolean
        Dim sAddFrameValue As String = String.Empty
        ' Whatever these start with, both are set to 0 before any parsing. They are reused by
        ' every group in the method, so each group relies on FormatAsSingle to refresh them before
        ' they are summed.
        Dim iRcValue As Single = Single.MinValue
        Dim iAddValue As Single = Single.MinValue
        iRcValue = 0
        iAddValue = 0
        ' The CFNotSet_ flag is true until this condition has been evaluated for this winProps.
        ' The condition is evaluated once, its result is stored in CF_ and the flag is cleared, so
        ' R76701 and later calls on the same object read the cached answer instead of calling
        ' CustomCondition again.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        If winProps.CF_isCallFrameWidth4 = True Then
            bCalcIsDone = True
        End If
        ' Once an earlier condition in the group has matched, the later ones are not evaluated
        ' here and keep their unset flag. A later method that needs one of them evaluates it then.
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            If winProps.CF_isCallFrameWidth5 = True Then
                bCalcIsDone = True
            End If
        End If
        ' This is the last alternative of the first group. Any one of widths 4, 5 or 6 is enough
        ' to apply the single 75 addition, and a match never adds 75 more than once.
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            If winProps.CF_isCallFrameWidth6 = True Then
                bCalcIsDone = True
            End If
        End If
        ' The history entry below is written every time the group matches. That includes the case
        ' where rc was left unchanged because it was non-numeric but not empty, and the case where
        ' rc was replaced by error text.
        If bCalcIsDone Then
            ' The amount is held as a string so the same text can be parsed for the addition, used
            ' as the fallback value and passed to the history log.
            sAddFrameValue = "75"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    ' Worked case: with rc "1000", 1000 + 75 = 1075, and the sum is turned back
                    ' into a string by SingleToString.
                    rc = SingleToString(iRcValue)
                Else
                    ' This branch is reached only if the amount text fails to parse. rc is then
                    ' replaced by the bare amount rather than increased by it.
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc becomes an error message built from m_sError with the sub-rule
                ' number and the words "add to". A non-empty rc that does not parse, such as
                ' "N/A", skips both branches and passes through unchanged.
                rc = String.Format(m_sError, "76693", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76693, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "75")
        End If

        ' Resetting the flag makes the 90 group depend only on its own conditions. Without the
        ' reset, any match in the 75 group would also trigger the 90 addition.
        bCalcIsDone = False

        ' Widths 7 and 8 add 90, logged under 76695. They use the same parse, add or error steps
        ' as the 75 group.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If winProps.CF_isCallFrameWidth7 = True Then
            bCalcIsDone = True
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            If winProps.CF_isCallFrameWidth8 = True Then
                bCalcIsDone = True
            End If
        End If
        If bCalcIsDone Then
            ' Worked case: if only width 8 holds, "1000" becomes 1090. If width 5 also held, the
            ' 75 group has already produced "1075", so this group gives 1165.
            sAddFrameValue = "90"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text names sub-rule 76695, so an empty rc reaching this group reports
                ' this group and not the previous one.
                rc = String.Format(m_sError, "76695", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76695, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "90")
        End If

        ' Cleared again so the 9 or 10 group is tested on its own conditions.
        bCalcIsDone = False

        ' Widths 9 and 10 add 120, logged under 76696.
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If winProps.CF_isCallFrameWidth9 = True Then
            bCalcIsDone = True
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            If winProps.CF_isCallFrameWidth10 = True Then
                bCalcIsDone = True
            End If
        End If
        If bCalcIsDone Then
            ' Worked case: "600" with width 10 true becomes 720.
            sAddFrameValue = "120"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76696", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76696, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "120")
        End If

        ' Cleared before the final group, which has only one condition.
        bCalcIsDone = False

        ' Width 12 is tested alone, so there is no short-circuit chain. A true result adds 150,
        ' logged under 76697.
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        If winProps.CF_isCallFrameWidth12 = True Then
            bCalcIsDone = True
        End If
        If bCalcIsDone Then
            sAddFrameValue = "150"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    ' Worked case: "1200" becomes 1350 when width 12 holds and no earlier group
                    ' matched.
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76697", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76697, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "150")
        End If

        ' When none of the width conditions held, rc is returned exactly as it was passed in and
        ' nothing is logged.
        Return rc
    End Function


    ''' <summary>
    ''' Uses the same width groups and order as R76694 but with larger amounts: 120 for 4, 5 or 6,
    ''' 150 for 7 or 8, 210 for 9 or 10, and 270 for 12. These are logged under 76700, 76702, 76703
    ''' and 76704. As in R76694, the groups are independent, so more than one addition can land on
    ''' rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76701(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCalcIsDone As Boolean
        Dim sAddFrameValue As String = String.Empty
        Dim iRcValue As Single = Single.MinValue
        Dim iAddValue As Single = Single.MinValue
        iRcValue = 0
        iAddValue = 0

        ' If R76694 has already run on this winProps, these width results come from its cache and
        ' CustomCondition is not called again.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        If winProps.CF_isCallFrameWidth4 = True Then
            bCalcIsDone = True
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            If winProps.CF_isCallFrameWidth5 = True Then
                bCalcIsDone = True
            End If
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            If winProps.CF_isCallFrameWidth6 = True Then
                bCalcIsDone = True
            End If
        End If

        If bCalcIsDone Then
            ' Worked case: "1000" with width 5 true becomes 1120.
            sAddFrameValue = "120"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc turns into the error text for sub-rule 76700, and the later groups
                ' in this method leave it untouched, since it no longer parses and is no longer
                ' empty.
                rc = String.Format(m_sError, "76700", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76700, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "120")
        End If

        ' Cleared so the 150 group is decided only by widths 7 and 8.
        bCalcIsDone = False

        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If winProps.CF_isCallFrameWidth7 = True Then
            bCalcIsDone = True
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            If winProps.CF_isCallFrameWidth8 = True Then
                bCalcIsDone = True
            End If
        End If
        If bCalcIsDone Then
            ' Worked case: "1000" with width 7 true becomes 1150.
            sAddFrameValue = "150"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76702", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76702, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "150")
        End If

        ' Cleared so the 210 group is decided only by widths 9 and 10.
        bCalcIsDone = False

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If winProps.CF_isCallFrameWidth9 = True Then
            bCalcIsDone = True
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            If winProps.CF_isCallFrameWidth10 = True Then
                bCalcIsDone = True
            End If
        End If
        If bCalcIsDone Then
            ' Worked case: "800" with width 9 true becomes 1010.
            sAddFrameValue = "210"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76703", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76703, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "210")
        End If

        ' Cleared before the single width 12 test.
        bCalcIsDone = False

        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        If winProps.CF_isCallFrameWidth12 = True Then
            bCalcIsDone = True
        End If
        If bCalcIsDone Then
            ' Worked case: "1000" with width 12 true becomes 1270.
            sAddFrameValue = "270"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76704", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76704, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "270")
        End If

        ' Returns the accumulated value, or the input unchanged if no width condition held.
        Return rc
    End Function


    ''' <summary>
    ''' Filters by series: only the nine series IDs listed here pass rc on to R76715. Any other
    ''' series gets rc back unchanged, and no jamb answers are read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76714(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If winProps.iSeriesID = 5 _
            OrElse winProps.iSeriesID = 4 _
            OrElse winProps.iSeriesID = 2 _
            OrElse winProps.iSeriesID = 19 _
            OrElse winProps.iSeriesID = 6 _
            OrElse winProps.iSeriesID = 21 _
            OrElse winProps.iSeriesID = 22 _
            OrElse winProps.iSeriesID = 23 _
            OrElse winProps.iSeriesID = 24 Then
            ' The series check is made once here. R76715 and the rules below it do not repeat it,
            ' so calling R76715 directly would skip this filter.
            rc = GetWindowInstructionValue_Case1033_R76715(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' For series outside the list, this is the original rc.
        Return rc

    End Function

    ''' <summary>
    ''' Applies up to three jamb-extension rules. Each one is preceded by oRule.SetMainProperties
    ''' with the number of the rule it leads to, so the CSRuleVariableValue calls in each test run
    ''' with oRule set to that rule. Given consistent answers, the three tests are mutually
    ''' exclusive, so at most one of R76716, R76719 and R76723 changes rc in one call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76715(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Sets oRule to 76716, with the other five properties at zero, before the test below reads
        ' any answers through it.
        oRule.SetMainProperties(76716, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this is four alternatives. The first two are an
        ' extension answer of 9 3/4" or 10" with the jamb answer "Other (Jamb Extension
        ' Included)". The other two are a Custom extension with that jamb answer and a custom
        ' overall width of exactly 9.75 or exactly 10. Each alternative calls CSRuleVariableValue
        ' afresh for every answer it reads.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) = 9.75 OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) = 10 Then
            ' This is the only path to the 90 and 120 height allowances of R76716. A frame
            ' matching here is excluded from the two tests below.
            rc = GetWindowInstructionValue_Case1033_R76716(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        ' Switches oRule to 76719. This runs whether or not R76716 applied, so the following tests
        ' always read their answers with the new rule set.
        oRule.SetMainProperties(76719, 0, 0, 0, 0, 0)

        ' Matches a Custom extension with the "Other" jamb answer and a custom width below 9.25,
        ' excluding 8.25. For example, 9.0 qualifies, while 8.25 and 9.25 do not, and those two
        ' widths fall through every test here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <> 8.25 AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) < 9.25 Then
            ' Frames matching here get the smaller allowances of R76719 (75 and 90). This range
            ' cannot overlap R76716's 9.75 and 10 or R76723's range above 9.25.
            rc = GetWindowInstructionValue_Case1033_R76719(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' A Custom width of 9.75 or 10 is left out of the > 9.25 test below, because R76716
        ' already applies to it, so such a frame gets only the R76716 allowance.
        oRule.SetMainProperties(76723, 0, 0, 0, 0, 0)
        'Or  (Jamb Width Answer = Other (Jamb Extension Included))
        '	And (Other Jamb Extension Width Answer = Custom)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) > 9.25 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <> 9.75 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <> 10 Then
            ' For example, a Custom width of 9.5 lands here. A width of exactly 9.25 fails both
            ' this strict greater-than test and the strict less-than test above, so it gets no
            ' allowance from this method.
            rc = GetWindowInstructionValue_Case1033_R76723(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If
        ' Returns rc after whichever one of the three rules applied, or unchanged if none did.
        Return rc
    End Function


    ''' <summary>
    ''' Adds height allowances: 90 if the height is 6, 6.8 or 6.10 (logged 76713), and 120 if it is
    ''' 8 (logged 76717). R76715 reaches it for the 9 3/4" or 10" extension answers, or for a Custom
    ''' width of 9.75 or 10.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76716(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCalcIsDone As Boolean
        Dim sAddFrameValue As String = String.Empty
        Dim iRcValue As Single = Single.MinValue
        Dim iAddValue As Single = Single.MinValue
        iRcValue = 0
        iAddValue = 0

        ' These height flags are shared with R76719 and R76723 through the same winProps, so
        ' whichever rule runs first decides when CustomCondition is actually called.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        If winProps.CF_isCallFrameHeight6 = True Then
            bCalcIsDone = True
        End If
        ' Later height checks run only if the 6 condition was false, so a height-6 frame never
        ' evaluates 6.8 or 6.10 here.
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            If winProps.CF_isCallFrameHeight68 = True Then
                bCalcIsDone = True
            End If
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            If winProps.CF_isCallFrameHeight610 = True Then
                bCalcIsDone = True
            End If
        End If

        ' Worked case: "1000" with height 6.8 true becomes 1090.
        If bCalcIsDone Then
            sAddFrameValue = "90"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc becomes the error text for sub-rule 76713, and the height-8 step
                ' below will not alter that text.
                rc = String.Format(m_sError, "76713", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76713, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "90")
        End If

        bCalcIsDone = False

        ' The height-8 check does not depend on the outcome of the first group. Its block tests
        ' the cached result directly, so the reset flag above plays no part in it.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        If winProps.CF_isCallFrameHeight8 = True Then
            ' Worked case: "1000" with height 8 true becomes 1120. If a height-6 class had also
            ' matched, the input here would already be "1090" and the result 1210.
            sAddFrameValue = "120"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76717", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76717, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "120")
        End If
        ' Returns rc, unchanged if no height condition held.
        Return rc

    End Function


    ''' <summary>
    ''' Same height tests as R76716 with smaller amounts: 75 for 6, 6.8 or 6.10 (logged 76718) and
    ''' 90 for 8 (logged 76721). R76715 reaches it for Custom widths below 9.25 other than 8.25.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76719(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCalcIsDone As Boolean
        Dim sAddFrameValue As String = String.Empty
        Dim iRcValue As Single = Single.MinValue
        Dim iAddValue As Single = Single.MinValue
        iRcValue = 0
        iAddValue = 0
        ' Reuses any height result already cached on winProps by an earlier rule, and caches new
        ' ones for later rules.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        If winProps.CF_isCallFrameHeight6 = True Then
            bCalcIsDone = True
        End If
        ' As in R76716, a true height-6 result stops the 6.8 and 6.10 conditions from being
        ' evaluated in this group.
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            If winProps.CF_isCallFrameHeight68 = True Then
                bCalcIsDone = True
            End If
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            If winProps.CF_isCallFrameHeight610 = True Then
                bCalcIsDone = True
            End If
        End If

        If bCalcIsDone Then
            ' Worked case: "1000" with height 6.10 true becomes 1075.
            sAddFrameValue = "75"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text names sub-rule 76718 when rc arrives empty.
                rc = String.Format(m_sError, "76718", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76718, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "75")
        End If

        bCalcIsDone = False

        ' Height 8 is checked regardless of the first group and adds 90 on top of whatever rc now
        ' holds.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        If winProps.CF_isCallFrameHeight8 = True Then
            ' Worked case: "1000" becomes 1090, or 1165 if the 75 group also applied.
            sAddFrameValue = "90"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76721", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76721, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "90")
        End If
        ' Returns rc, unchanged when neither height group matched.
        Return rc

    End Function


    ''' <summary>
    ''' Same height groups with larger allowances: 6, 6.8 or 6.10 add 120 and class 8 adds 150.
    ''' It is reached for a Custom extension wider than 9.25, other than the 9.75 and 10
    ''' widths that R76716 handles.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1033_R76723(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCalcIsDone As Boolean
        Dim sAddFrameValue As String = String.Empty
        Dim iRcValue As Single = Single.MinValue
        Dim iAddValue As Single = Single.MinValue
        iRcValue = 0
        iAddValue = 0

        ' This reads a cached result when an earlier rule already evaluated the same height
        ' class for this winProps.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        If winProps.CF_isCallFrameHeight6 = True Then
            bCalcIsDone = True
        End If
        ' Short-circuits the same way as the other height rules: 6.8 is only evaluated when 6 was
        ' false, and 6.10 only when both were false.
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            If winProps.CF_isCallFrameHeight68 = True Then
                bCalcIsDone = True
            End If
        End If
        If Not bCalcIsDone Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            If winProps.CF_isCallFrameHeight610 = True Then
                bCalcIsDone = True
            End If
        End If

        ' For example, "1000" becomes "1120".
        If bCalcIsDone Then
            sAddFrameValue = "120"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text names sub-rule 76722 for an empty rc, and the height-8 step
                ' leaves that text as it is.
                rc = String.Format(m_sError, "76722", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76722, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "120")
        End If

        bCalcIsDone = False

        ' Height 8 is tested independently of the first group, using the cached flag if an earlier
        ' rule has already set it.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        If winProps.CF_isCallFrameHeight8 = True Then
            ' Worked case: "1000" with height 8 true becomes 1150. If the first group had already
            ' made it "1120", the result would be 1270.
            sAddFrameValue = "150"
            'ensure that the existing value (rc) is defined
            If FormatAsSingle(rc, iRcValue) Then
                'ensure that iAddValue is defined
                If FormatAsSingle(sAddFrameValue, iAddValue) Then
                    'increase the value by sAddFrameValue.
                    iRcValue = iRcValue + iAddValue
                    rc = SingleToString(iRcValue)
                Else
                    rc = sAddFrameValue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text here names sub-rule 76724.
                rc = String.Format(m_sError, "76724", "add to")
            End If
            'Log entry into the bomhistory table
            AddHistoryLogEntryStandardValueRule(76724, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "150")
        End If
        ' Returns rc, unchanged when neither height group matched.
        Return rc

    End Function

#End Region

End Class
