' Computes a numeric part value for window assemblies under property case 390 by passing a running
' value string, rc, through a chain of rule checks. Each method receives the current rc and tests
' window answers held in winProps. Some tests use cached CustomCondition results and others use
' CSRuleVariableValue on question answers. A matching test adds a constant to rc, replaces rc, or
' hands rc to a rule-specific method that returns the new value. Each change made here is recorded
' with AddHistoryLogEntryStandardValueRule under a rule number, and before each
' CSRuleVariableValue test the code calls oRule.SetMainProperties with the number of the rule
' being checked.
#Region "Imports"
Imports WeltaRia.BO
Imports WeltaRia.Interface
Imports ZALDETIA.DataLayer.Interface
Imports System.Data.OleDb

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WindowNumericProperty - Case 390 "

    ''' <summary>
    ''' Adds a width-dependent allowance to rc: call frame widths 4, 5 or 6 add 60, 7 adds 75, 8
    ''' adds 90, 9 or 10 add 120, and 12 adds 180. The five groups are separate If blocks, so if
    ''' conditions in more than one group are true the additions accumulate. With rc "100" and only
    ''' width 7 true, the result is "175". A non-numeric rc is kept as is unless it is empty, in
    ''' which case it becomes the m_sError text for that rule.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75805(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Call Frame Width Assignments
        Dim sTemp As String = String.Empty
        ' fValue1 receives rc as a number and then the sum, and fValue2 receives the constant
        ' being added.
        Dim fValue1 As Single = 0
        Dim fValue2 As Single = 0

        ' Lazy cache: CustomCondition runs only while the CFNotSet_ flag is set. Its result is
        ' stored in the matching CF_ field and the flag is cleared, so a later check of the same
        ' width reads the stored result instead of evaluating again.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim bMatch As Boolean = winProps.CF_isCallFrameWidth4
        ' Width 5 is consulted only if width 4 was false, and width 6 only if both were false, so
        ' a true width 4 leaves the other two conditions unevaluated and uncached.
        If Not bMatch Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bMatch = winProps.CF_isCallFrameWidth5
        End If
        If Not bMatch Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bMatch = winProps.CF_isCallFrameWidth6
        End If
        ' Standard add step: when both rc and the constant convert through FormatAsSingle, their
        ' sum is written back to rc with SingleToString.
        If bMatch Then
            sTemp = "60"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    ' Reached only when rc converted but the constant did not; rc then takes the
                    ' constant's text.
                    rc = sTemp
                End If
            Else
                ' A non-empty, non-numeric rc, such as an earlier error message, passes through
                ' untouched. Only an empty rc is turned into the error text, formatted with rule
                ' number 73907 and the words "add to".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73907", "add to")
                End If
            End If
            ' Logged as an Add of "60" under rule 73907 with the resulting rc, even when rc ended
            ' up as the error text or was left unchanged.
            AddHistoryLogEntryStandardValueRule(73907, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "60")
        End If

        ' Width 7 is tested whatever happened above, because bMatch is overwritten here rather
        ' than combined with the earlier result.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bMatch = winProps.CF_isCallFrameWidth7
        ' Same add-or-error step with 75, so rc "100" becomes "175"; the error and history entry
        ' use rule 75806.
        If bMatch Then
            sTemp = "75"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75806", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75806, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "75")
        End If

        ' Width 8 adds 90 through the same pattern, with errors and history under rule 75807.
        If winProps.CFNotSet_isCallFrameWidth8 Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        bMatch = winProps.CF_isCallFrameWidth8
        If bMatch Then
            sTemp = "90"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75807", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75807, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "90")
        End If

        ' Widths 9 and 10 share the 120 allowance, and width 10 is evaluated only when width 9 is
        ' false.
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bMatch = winProps.CF_isCallFrameWidth9
        If Not bMatch Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bMatch = winProps.CF_isCallFrameWidth10
        End If
        ' rc "100" with width 9 or 10 true becomes "220"; errors and history use rule 75808.
        If bMatch Then
            sTemp = "120"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75808", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75808, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "120")
        End If

        ' Width 12 stands alone and adds 180, with errors and history under rule 75809.
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bMatch = winProps.CF_isCallFrameWidth12
        If bMatch Then
            sTemp = "180"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75809", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75809, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "180")
        End If

        ' When no width condition matched, rc comes back exactly as it was passed in.
        Return rc
    End Function ' GetWindowPartValue_Case390_R75805 
    ''' <summary>
    ''' Adds a sash-type allowance: 20 for double hung windows and 40 for single hung windows. For
    ''' fixed window construction it adds 20 or 40 depending on whether the operating-panel answer
    ''' is "Left &amp; Right Operating Panels". For example, a fixed window with that answer and rc
    ''' "50" gives "90".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75810(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        Dim fValue1 As Single = 0
        Dim fValue2 As Single = 0

        ' Points oRule at rule 73908 under case 390 before CSRuleVariableValue reads the
        ' operating-panel answer below.
        oRule.SetMainProperties(73908, Nothing, Nothing, 390, Nothing, Nothing)
        ' AndAlso binds tighter than OrElse, so this reads DoubleHung OrElse (Fixed AndAlso answer
        ' <> "Left & Right Operating Panels"). For a double hung window, the answer is never read.
        If winProps.iBasePType = ProductTypes.DoubleHungWindow OrElse _
            winProps.iBasePType = ProductTypes.FixedWindowConstruction AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
               "Unit Type", "Operating Panel (Exterior View)")) <> "Left & Right Operating Panels" Then
            ' Same add step as in the width method: a numeric rc gains 20, an empty unparseable rc
            ' becomes the error text for 73908, and any other text is kept.
            sTemp = "20"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73908", "add to")
                End If
            End If
            ' The history entry records an Add of "20" under rule 73908 whenever the condition
            ' held, whatever rc became.
            AddHistoryLogEntryStandardValueRule(73908, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "20")
        End If

        ' The second test compares the same answer text with = where the first used <>, so for
        ' fixed window construction the two tests split on that answer.
        oRule.SetMainProperties(75812, Nothing, Nothing, 390, Nothing, Nothing)
        ' Groups as SingleHung OrElse (Fixed AndAlso answer = "Left & Right Operating Panels").
        If winProps.iBasePType = ProductTypes.SingleHungWindow OrElse _
            winProps.iBasePType = ProductTypes.FixedWindowConstruction AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
               "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            sTemp = "40"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTemp, fValue2) Then
                    fValue1 = fValue1 + fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75812", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75812, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.ValueofPart, "40")
        End If

        Return rc
    End Function ' GetWindowPartValue_Case390_R75810 
    ''' <summary>
    ''' Sets a base value from the call frame height. It then passes rc through up to eight
    ''' rule-specific methods, each guarded by a question-answer test. Unlike the width steps, the
    ''' height steps replace rc rather than add to it. Each delegated method receives the current rc
    ''' and the same property objects, and its return value becomes the new rc, so the order of the
    ''' checks decides what each later step sees.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73910(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        ' Heights 6, 6.8 and 6.10 are tried in turn using the same lazy cache, stopping at the
        ' first true one.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim bMatch As Boolean = winProps.CF_isCallFrameHeight6
        If Not bMatch Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bMatch = winProps.CF_isCallFrameHeight68
        End If
        If Not bMatch Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bMatch = winProps.CF_isCallFrameHeight610
        End If
        ' Replace, not add: any previous rc, including an error message, is overwritten with "250"
        ' and logged as a Replace under rule 73909.
        If bMatch Then
            sTemp = "250"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(73909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.ValueofPart, "250")
        End If

        ' Height 8 is checked on its own. If a height in the first group and height 8 were both
        ' true, "313" would overwrite "250" because it runs second.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        bMatch = winProps.CF_isCallFrameHeight8
        If bMatch Then
            ' Logged as a Replace under rule 75548 with the new value "313".
            sTemp = "313"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(75548, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.ValueofPart, "313")
        End If

        ' From here on, each step pairs SetMainProperties with the rule number of the method it
        ' may call. Unlike in the sash-type method, the fourth argument here is Nothing rather
        ' than 390.
        oRule.SetMainProperties(75813, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' An interior frame material of "PVC Capped Inside" or "Aluminum Interior" sends rc
        ' through rule 75813. The answer is read a second time only if the first comparison fails.
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Number, winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.Unspecified, _
           "Frame", "Interior Frame Material")) = "PVC Capped Inside" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Number, winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.Unspecified, _
               "Frame", "Interior Frame Material")) = "Aluminum Interior" Then
            ' The delegated method's return value replaces rc, which is how its result reaches the
            ' later checks.
            rc = GetWindowPartValue_Case390_R75813(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75815, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Four alternatives, each requiring the jamb width "Other (Jamb Extension Included)". The
        ' first two match an extension of 8 1/4" or 9 1/4" extended to the interior, where the
        ' doubled quotes are VB escapes for a single inch mark. The other two match a "Custom"
        ' extension whose overall width converts with CDbl to exactly 8.25 or 9.25. CDbl is
        ' reached only after both text tests in its branch pass.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
           "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Number, CStr(winProps.QV15_Frame_CustomJambOverallWidthFloatValue), RuleSections.Unspecified, _
            "Frame", "Custom Jamb Overall Width"))) = 8.25) OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Number, CStr(winProps.QV15_Frame_CustomJambOverallWidthFloatValue), RuleSections.Unspecified, _
            "Frame", "Custom Jamb Overall Width"))) = 9.25) Then
            rc = GetWindowPartValue_Case390_R75815(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75818, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Without parentheses, AndAlso groups first: (9 3/4" extension AndAlso Other jamb) OrElse
        ' (10" extension AndAlso Other jamb).
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
           "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" Then
            rc = GetWindowPartValue_Case390_R75818(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75823, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Custom jamb widths up to and including 9.25 go to rule 75823, and larger ones go to
        ' 75826 below. Widths of 8.25 and 9.25 also satisfied rule 75815 above, so for those rc
        ' passes through 75815 and then 75823.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
           "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Number, CStr(winProps.QV15_Frame_CustomJambOverallWidthFloatValue), RuleSections.Unspecified, _
            "Frame", "Custom Jamb Overall Width"))) <= 9.25 Then
            rc = GetWindowPartValue_Case390_R75823(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75826, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Same custom-width test as the one above but with > 9.25, so a width of 10 reaches only
        ' rule 75826.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Number, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Unspecified, _
           "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Number, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unspecified, _
            "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Number, CStr(winProps.QV15_Frame_CustomJambOverallWidthFloatValue), RuleSections.Unspecified, _
            "Frame", "Custom Jamb Overall Width"))) > 9.25 Then
            rc = GetWindowPartValue_Case390_R75826(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75820, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Only the answer "Security Bar" routes rc through rule 75820.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_SecurityBarAnswer", RuleVariableTypes.Number, winProps.QV21_Hardware_SecurityBarAnswer, RuleSections.Unspecified, _
           "Hardware", "Security Bar")) = "Security Bar" Then
            rc = GetWindowPartValue_Case390_R75820(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(75821, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Assembly 127 matches the left-panel answers and 128 the right-panel ones, each in a
        ' plain and a 3LITE form. "Left & Right Operating Panels (2LITE)" and "Left & Right
        ' Operating Panels" match for any assembly ID. For example, assembly 128 with "Left
        ' Operating Panel (Exterior View)" does not call rule 75821.
        If (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
           "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
            "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
            "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
            "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
            "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Number, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unspecified, _
            "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            rc = GetWindowPartValue_Case390_R75821(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        'Determination of where nail fin is required
        oRule.SetMainProperties(75831, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Only "Nail Fin Only" triggers rule 75831; any other answer leaves rc as the earlier
        ' steps set it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Number, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Unspecified, _
           "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then
            rc = GetWindowPartValue_Case390_R75831(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' The returned rc reflects every height replacement and delegated rule that applied, in
        ' the order listed above.
        Return rc
    End Function ' GetWindowPartValue_Case390_R73910 
#End Region

End Class 'GeneratedScript_BillOfMaterials
