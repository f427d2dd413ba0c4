' Computes bill-of-materials instruction values for a window as numeric strings, built up by rule
' checks that each add a constant to a running total. In the case 1024 path,
' GetWindowInstructionValue_Case1024_R76446 adds an amount picked by the call-frame width
' conditions. It then hands the same rc, oRule and winProps to R76797 (jamb answers) and R76460
' (footlock), each of which adds its own amounts and returns the new total. winProps is shared
' state: each CustomCondition result is cached in it behind a CFNotSet flag, so a width condition
' runs at most once per winProps, whichever method asks first. The case 1005 path sets the value
' to "0" and delegates to R76429 for a fixed set of series IDs.
Imports WeltaRia.DataAccessInterface.DataAccess
Imports WeltaRia.DataAccessInterface.DataAccessCache

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue Private Methods - WNAIV case 1024"

    ''' <summary>
    ''' Each width block below is tested on its own, so several can fire and each adds its constant
    ''' to rc. Widths 4, 5 and 6 share one block worth 540; 7 adds 621, 8 adds 675, 9 adds 720, 10
    ''' adds 780 and 12 adds 960. After the width blocks, the jamb rule (76797) and the footlock
    ''' rule (76460) may add more through their helper methods. The returned rc is the input total
    ''' plus everything that matched.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1024_R76446(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1024, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' strValue holds the constant of the block that fired; fTempVal and fTemp2 are scratch
        ' slots for parsing rc and that constant.
        Dim strValue As String = String.Empty
        Dim fTempVal As Single = 0.0
        Dim fTemp2 As Single = 0.0

        'If IsCallFrameWidth(4)
        If winProps.CFNotSet_isCallFrameWidth4 Then
            ' Lazy cache: the condition is evaluated only while its CFNotSet flag is True, and the
            ' flag is cleared only after the result is stored. If CustomCondition throws, the flag
            ' stays set and the condition is retried on the next call.
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim bEvalRule As Boolean = winProps.CF_isCallFrameWidth4
        ' OR chain over widths 4, 5 and 6: a later width is only evaluated while the earlier ones
        ' are False. So when width 4 holds, the width 5 and 6 conditions stay unevaluated and
        ' their flags stay set.
        If (Not bEvalRule) Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bEvalRule = winProps.CF_isCallFrameWidth5
        End If
        If (Not bEvalRule) Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bEvalRule = winProps.CF_isCallFrameWidth6
        End If
        If bEvalRule Then
            ' Example: incoming rc "100" with width 5 true parses to 100, adds 540 and leaves rc
            ' as the string form of 640. The history entry after this block logs rule 76445, the
            ' resulting rc and the constant "540", even when rc has become error text.
            strValue = "540"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                ' The code relies on FormatAsSingle writing the parsed number into its second
                ' argument. The sum is therefore only taken when both rc and the constant parse.
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    ' The sum is kept as a Single, so totals carry about seven significant digits
                    ' before being turned back into text.
                    rc = SingleToString(fTempVal)
                Else
                    ' If the constant itself fails to parse, it replaces rc outright instead of
                    ' being added.
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty incoming rc yields m_sError filled with the rule ID and "add to", not
                ' the constant. A non-empty rc that does not parse, such as an earlier error text,
                ' is left untouched, so the first error survives later blocks.
                rc = String.Format(m_sError, "76445", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76445, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "540")
        End If

        'If IsCallFrameWidth(7)
        If winProps.CFNotSet_isCallFrameWidth7 Then
            ' Width 7 is checked independently of the 4–6 chain, and bEvalRule's earlier value is
            ' overwritten here.
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth7
        If bEvalRule Then
            strValue = "621"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76448", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76448, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "621")
        End If

        'If IsCallFrameWidth(8)
        If winProps.CFNotSet_isCallFrameWidth8 Then
            ' Example: rc "0" with only width 8 true becomes the string form of 675, logged under
            ' rule 76449.
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth8
        If bEvalRule Then
            strValue = "675"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76449", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76449, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "675")
        End If

        'If IsCallFrameWidth(9)
        If winProps.CFNotSet_isCallFrameWidth9 Then
            ' Width 9 adds 720 under rule 76449's neighbour 76450; its cached result is reused by
            ' R76797.
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth9
        If bEvalRule Then
            strValue = "720"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76450", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76450, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "720")
        End If

        'If IsCallFrameWidth(10)
        If winProps.CFNotSet_isCallFrameWidth10 Then
            ' Width 10 adds 780; in R76797 the same condition is grouped with width 9.
            winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth10 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth10
        If bEvalRule Then
            strValue = "780"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76451", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "780")
        End If

        'If IsCallFrameWidth(12)
        If winProps.CFNotSet_isCallFrameWidth12 Then
            ' Width 12 adds the largest amount here, 960, and is the last width test in this
            ' method.
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth12
        If bEvalRule Then
            strValue = "960"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76452", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76452, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "960")
        End If

        'Case' value = '6 5/8"'
        oRule.SetMainProperties(76797, 0, 0, 0, 0, 0)
        ' oRule is set to 76797 just before, so the answer lookups below are made under that rule.
        ' The literal "6 5/8""" is the text 6 5/8 followed by an inch mark, because a doubled
        ' quote inside a VB string stands for one quote character.
        bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.StringType, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = _
                "6 5/8"""

        'Case' value = 'Other (Jamb Extension Included)'
        If (Not bEvalRule) Then
            ' Second alternative: the jamb width answer is the "Other" choice, the extension width
            ' answer is "Custom", and the custom overall width equals 6.625. Each test only runs
            ' if the one before it passed.
            bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.StringType, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = _
                    "Other (Jamb Extension Included)"
            If bEvalRule Then
                'AND strValue = 'Custom'
                bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.StringType, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = _
                        "Custom"
            End If

            'AND value = 6.625
            If bEvalRule Then
                ' 6.625 is 6 5/8 in decimal, so this alternative matches the same width as the
                ' first test when entered as a custom value.
                bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.StringType, (winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) = _
                            6.625
            End If

            'OR strValue = 'Applied 4 Sides'
        End If
        ' "Applied 4 Sides" is ORed with the whole group above, so it is only consulted when
        ' neither jamb alternative matched.
        If (Not bEvalRule) Then
            bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.StringType, winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Frame, "Frame", "Interior Jamb Extension Application Method")) = _
                    "Applied 4 Sides"
        End If
        If bEvalRule Then
            ' The helper receives the current rc and returns the new total. Passing the same
            ' winProps lets it reuse the width conditions already cached above.
            rc = GetWindowInstructionValue_Case1024_R76797(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Case' value = 'Footlock'
        oRule.SetMainProperties(76460, 0, 0, 0, 0, 0)
        ' The footlock rule is independent of the jamb rule, so both can add to rc in one call;
        ' oRule is switched to 76460 first.
        bEvalRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.StringType, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Frame, "Hardware", "Footlock")) = _
                "Footlock"
        If bEvalRule Then
            rc = GetWindowInstructionValue_Case1024_R76460(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        ' If no block matched, the incoming rc comes back unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Adds a second, smaller set of amounts per call-frame width: widths 4–6 add 60, 7 adds 75, 8
    ''' adds 90, 9 or 10 add 120, and 12 adds 180. When called from R76446, widths 7, 8, 9, 10 and
    ''' 12 are already cached. Widths 5 and 6 follow the same short-circuit, so they are read from
    ''' the cache whenever they are needed.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1024_R76797(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1024, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strValue As String = String.Empty
        Dim fTempVal As Single = 0.0
        Dim fTemp2 As Single = 0.0

        'If IsCallFrameWidth(4)
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim bEvalRule As Boolean = winProps.CF_isCallFrameWidth4
        If (Not bEvalRule) Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bEvalRule = winProps.CF_isCallFrameWidth5
        End If
        If (Not bEvalRule) Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bEvalRule = winProps.CF_isCallFrameWidth6
        End If
        If bEvalRule Then
            ' Example: after R76446 has made rc "540" for width 4, this block adds 60, giving the
            ' string form of 600.
            strValue = "60"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                ' Error IDs and history IDs in this method are the rule numbers of each block,
                ' 76798 through 76803.
                rc = String.Format(m_sError, "76798", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76798, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "60")
        End If

        'If IsCallFrameWidth(7)
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth7
        If bEvalRule Then
            strValue = "75"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                ' Same empty-rc rule as the other blocks: an empty total turns into the formatted
                ' m_sError text for 76796.
                rc = String.Format(m_sError, "76796", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76796, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "75")
        End If

        'If IsCallFrameWidth(8)
        If winProps.CFNotSet_isCallFrameWidth8 Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth8
        If bEvalRule Then
            strValue = "90"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76800", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76800, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "90")
        End If

        'If IsCallFrameWidth(9)
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth9
        ' Here widths 9 and 10 share one block worth 120, whereas R76446 gives them separate
        ' amounts (720 and 780).
        If (Not bEvalRule) Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bEvalRule = winProps.CF_isCallFrameWidth10
        End If
        If bEvalRule Then
            strValue = "120"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76801", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76801, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "120")
        End If

        'If IsCallFrameWidth(12)
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bEvalRule = winProps.CF_isCallFrameWidth12
        If bEvalRule Then
            ' Width 12 adds 180, logged under 76803.
            strValue = "180"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76803", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76803, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "180")
        End If

        ' Returns the total with any jamb-extension amounts added.
        Return rc
    End Function

    ''' <summary>
    ''' Footlock amounts by iBasePType: 24 adds 20, 26 adds 40, and 25 adds 20 or 40 depending on
    ''' whether the exterior-view panel answer is "Left &amp; Right Operating Panels". The two
    ''' type-25 tests are exact opposites, so for any type at most one of the two blocks fires.
    ''' Types other than 24, 25 and 26 add nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1024_R76460(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1024, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strValue As String = String.Empty
        Dim fTempVal As Single = 0.0
        Dim fTemp2 As Single = 0.0

        'if value = '1'
        oRule.SetMainProperties(76459, 0, 1024, 0, 0, 0)
        ' oRule is set to 76459 before this group, so the answer lookup below is attributed to
        ' that rule.
        Dim bEvalRule As Boolean = winProps.iBasePType = 24
        'if value = '2'
        'AND Unit Type - Operating Panel (Exterior View) <> 'Left & Right Operating Panels'
        If (Not bEvalRule) Then
            ' AndAlso ensures the panel answer is only looked up when iBasePType is 25.
            bEvalRule = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.StringType, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) <> _
                    "Left & Right Operating Panels"
        End If
        If bEvalRule Then
            strValue = "20"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                ' As elsewhere, an empty incoming rc becomes the m_sError text for 76459 instead
                ' of "20".
                rc = String.Format(m_sError, "76459", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76459, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "20")
        End If
        'if value = '3'
        oRule.SetMainProperties(76461, 0, 1024, 0, 0, 0)
        ' oRule is re-pointed to 76461 so the second panel lookup is made under that rule, not
        ' 76459.
        bEvalRule = winProps.iBasePType = 26
        'if value = '2'
        'AND Unit Type - Operating Panel (Exterior View) = 'Left & Right Operating Panels'
        If (Not bEvalRule) Then
            ' Complement of the earlier type-25 test: with both panels operating, type 25 gets 40
            ' instead of 20.
            bEvalRule = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.StringType, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = _
                    "Left & Right Operating Panels"
        End If
        If bEvalRule Then
            ' Example: rc "615" arriving with iBasePType 26 becomes the string form of 655.
            strValue = "40"

            'Add strValue to rc
            If FormatAsSingle(rc, fTempVal) Then
                If FormatAsSingle(strValue, fTemp2) Then
                    fTempVal += fTemp2
                    rc = SingleToString(fTempVal)
                Else
                    rc = strValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76461", "add to")
            End If

            'Add History Log Entry
            Me.AddHistoryLogEntryStandardValueRule(76461, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CriteriaResult, "40")
        End If

        ' Returns the total, unchanged when iBasePType matched none of the cases.
        Return rc
    End Function

#End Region

#Region "WNAIV1005 case block"

    ''' <summary>
    ''' Builds a BOMRule from the source window, its parent wrapping and its grille, plus the
    ''' WindowInfo_WNAIV1005 and attribute objects. It sets rc to "0" and logs that as a constant
    ''' entry for rule 76316. Only when the series ID is 5, 4, 2, 6, 21, 22 or 23 does it pass rc to
    ''' R76429; otherwise "0" is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1005(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        '*********************************************************
        Dim oAppliedGrille As AGrilleApp
        Dim bev As Boolean
        Dim icap As BOMLookupRoutineAttributes
        Dim oBOMRule As BOMRule
        Dim oVSAG As AWindow
        Dim oVSAGWrapping As MIREVELWrapping
        ' The Nothing assignments are immediately replaced by the window's own wrapping and
        ' grille.
        oVSAG = SourceWindow
        oVSAGWrapping = Nothing
        oAppliedGrille = Nothing
        oVSAGWrapping = oVSAG.ParentWrapping
        oAppliedGrille = oVSAG.Grilleapp
        oBOMRule = New BOMRule()
        oBOMRule.Window = oVSAG
        oBOMRule.Wrapping = oVSAGWrapping
        oBOMRule.GrilleApp = oAppliedGrille
        Dim strValue As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV1005(oVSAG)
        icap = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' bev starts True, so the constant block below always runs before any series check.
        bev = True

        'BOM Rules  
        If bev Then
            ' rc holds "0" rather than an empty string before any sub-rule runs. This matters for
            ' the add pattern above, where an empty rc turns into error text instead of a sum.
            strValue = "0"
            rc = strValue
            Me.AddHistoryLogEntryStandardValueRule(76316, rc, AssemblyID, InstructionID, -1, -1,
                    BomHistoryActions.Constant, BomHistoryTargets.CriteriaResult, "0")
        End If

        ' The series test is an OR chain; once one ID matches, the remaining comparisons are
        ' skipped, and their order does not change the result.
        bev = (winProps.iSeriesID = 5)
        If Not bev Then
            bev = (winProps.iSeriesID = 4)
        End If
        If Not bev Then
            bev = (winProps.iSeriesID = 2)
        End If
        If Not bev Then
            bev = (winProps.iSeriesID = 6)
        End If
        If Not bev Then
            bev = (winProps.iSeriesID = 21)
        End If
        If Not bev Then
            bev = (winProps.iSeriesID = 22)
        End If
        If Not bev Then
            bev = (winProps.iSeriesID = 23)
        End If
        If bev Then
            ' The series-specific rule gets the "0" start value together with the rule object,
            ' window properties and attributes built above.
            rc = GetWindowInstructionValue_Case1005_R76429(AssemblyID, InstructionID, rc, oBOMRule, winProps, icap)
        End If
        ' Returns "0" for any series outside the listed IDs.
        Return rc
        '*********************************************************
    End Function

#End Region

End Class
