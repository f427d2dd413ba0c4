' Computes bill-of-materials part values for window case 390 by passing a string result, rc,
' through rule methods that either add fixed amounts to it or replace it. R73917 dispatches: for
' each rule it points the shared oRule at a rule number, tests the window's answers with
' CSRuleVariableValue, and on a match passes rc to that rule's method, so each result feeds the
' next rule. R75976 and R75835 add lengths for call-frame-width conditions, and R75545 replaces rc
' with a fixed value per width. Condition results are cached on winProps in paired CF_/CFNotSet_
' fields, so each is evaluated at most once per winProps and shared by these methods.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Adds a fixed length to rc for each call-frame-width band that holds. The bands are 8-9, then
    ''' 9-10 or 0-10 depending on base product type, then 10-12. Each matching band adds its amount
    ''' and writes its own history entry. Because the bands are checked one after another on the
    ''' same rc, the additions stack when more than one band holds.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75976(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dLenNewJAWall As String = String.Empty
        ' Both start at zero. They are overwritten only when FormatAsSingle succeeds, and they are
        ' read only on that path.
        Dim iPart1 As Single = Nothing
        Dim iPart2 As Single = Nothing

        'Begin CR 75976 Addition
        If winProps.CFNotSet_isCallFrameWidth89 Then
            ' Evaluate the condition once and cache it on winProps. Clearing the NotSet flag means
            ' later calls with the same winProps, including R75835, reuse this result even if
            ' oAttributes differs.
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        If winProps.CF_isCallFrameWidth89 Then
            ' Example: rc "300" parses as a number and is summed with 900, giving "1200". A
            ' non-numeric, non-empty rc is left unchanged, but the history entry below is still
            ' written.
            dLenNewJAWall = "900"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc cannot be added to, so it becomes an error text built from m_sError
                ' with rule 75840 and the verb "add to". That text then continues through the
                ' later bands.
                rc = String.Format(m_sError, "75840", "add to")
            End If
            ' The entry is logged whenever the band matches, whether rc was summed, replaced or
            ' turned into an error. It records the resulting rc and the 900 that was applied.
            AddHistoryLogEntryStandardValueRule(75840, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "900")
        End If

        ' The 9-10 condition is evaluated only for pt523 windows and the 0-10 condition only for
        ' pt524. For any other type, both may stay unevaluated.
        If winProps.iBasePType = ProductTypes.pt523PrimaTilt Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
        End If
        If winProps.iBasePType = ProductTypes.pt524PrimaTilt Then
            If winProps.CFNotSet_isCallFrameWidth010 Then
                winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth010 = False
            End If
        End If
        ' The type test comes before each flag under AndAlso, so a flag is read only for the type
        ' that evaluated it. Reordering the operands could read a stale or never-set cache value.
        If (winProps.iBasePType = ProductTypes.pt523PrimaTilt AndAlso winProps.CF_isCallFrameWidth910) OrElse (winProps.iBasePType = ProductTypes.pt524PrimaTilt AndAlso winProps.CF_isCallFrameWidth010) Then
            dLenNewJAWall = "1050"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75842", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75842, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "1050")
        End If

        ' The 10-12 band is checked regardless of the earlier bands. Example: rc "100" with both
        ' 8-9 and 10-12 true becomes 100+900=1000, then 1000+1200=2200.
        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        If winProps.CF_isCallFrameWidth1012 Then
            dLenNewJAWall = "1200"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75843", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75843, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "1200")
        End If
        'End CR 75976
        Return rc
    End Function
    ''' <summary>
    ''' Same additive pattern as R75976 with larger amounts and five bands: 0-7 adds 720, 7-8 adds
    ''' 900, 8-9 adds 1080, 9-10 or 0-10 by type adds 1260, and 10-12 adds 1440. Each band logs
    ''' under its own rule number, 75833 to 75839.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75835(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dLenNewJAWall As String = String.Empty
        Dim iPart1 As Single = Nothing
        Dim iPart2 As Single = Nothing

        'Begin CR 75835
        'Adding in appropriate length for Jamb Angle Wall
        If winProps.CFNotSet_isCallFrameWidth07 Then
            ' This condition's cache is read and written only in this method. The 8-9, 9-10, 0-10
            ' and 10-12 caches below are the same fields R75976 uses.
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        If winProps.CF_isCallFrameWidth07 Then
            dLenNewJAWall = "720"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                ' For an empty rc, the error text replaces it. Later matching bands cannot add to
                ' that text and leave it unchanged.
                rc = String.Format(m_sError, "75833", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75833, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "720")
        End If


        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        If winProps.CF_isCallFrameWidth78 Then
            ' Example: rc "50" with only the 7-8 band true ends as "950".
            dLenNewJAWall = "900"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75836", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75836, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "900")
        End If


        ' If R75976 already ran for this winProps, the NotSet flag is cleared and the cached 8-9
        ' result is reused without calling CustomCondition again.
        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        If winProps.CF_isCallFrameWidth89 Then
            dLenNewJAWall = "1080"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75837", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75837, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "1080")
        End If


        ' As in R75976, the range tested depends on product type: pt523 uses 9-10 and pt524 uses
        ' 0-10. The combined test below guards the read of each flag by the same type check.
        If winProps.iBasePType = ProductTypes.pt523PrimaTilt Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
        End If
        If winProps.iBasePType = ProductTypes.pt524PrimaTilt Then
            If winProps.CFNotSet_isCallFrameWidth010 Then
                winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth010 = False
            End If
        End If
        If (winProps.iBasePType = ProductTypes.pt523PrimaTilt AndAlso winProps.CF_isCallFrameWidth910) OrElse (winProps.iBasePType = ProductTypes.pt524PrimaTilt AndAlso winProps.CF_isCallFrameWidth010) Then
            dLenNewJAWall = "1260"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75838", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75838, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "1260")
        End If

        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        ' The largest band adds 1440. Example: rc "0" with 8-9 and 10-12 both true gives
        ' 0+1080+1440=2520.
        If winProps.CF_isCallFrameWidth1012 Then
            dLenNewJAWall = "1440"
            If FormatAsSingle(rc, iPart1) Then
                If FormatAsSingle(dLenNewJAWall, iPart2) Then
                    iPart1 += iPart2
                    rc = SingleToString(iPart1)
                Else
                    rc = dLenNewJAWall
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75839", "add to")
            End If
            ' The history entry records the summed rc together with the 1440 applied by this band.
            AddHistoryLogEntryStandardValueRule(75839, rc, AssemblyID, , PartID, , BomHistoryActions.bhaAdd, BomHistoryTargets.bhtPart, "1440")
        End If
        'End CR 75835
        Return rc
    End Function
    ''' <summary>
    ''' Runs the rules attached to rule 73917 in a fixed order. Before each test, oRule is switched
    ''' to that rule's number so that variable lookups and history entries are made under it. The
    ''' same rc is handed from one rule method to the next, and the final value is returned.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73917(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'CR #75818
        'Set 73917 as a lookup to 75545 for the same conditions
        oRule.SetMainProperties(75545, , , , , )
        ' Rule 75545 applies for series 4, 5, 6 or 19, or for series 2 when the Garden door model
        ' answer is "Prima". Because of OrElse, the door model answer is looked up only for series
        ' 2.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 19 OrElse (winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.rvtAnswer, winProps.QV8_Garden_DoorModelAnswer, RuleSections.rsWindow, "Garden", "Door Model")) = "Prima") OrElse winProps.iSeriesID = 6 Then rc = GetWindowPartValue_Case390_R75545(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75767, , , , , )
        ' Rule 75767 applies when the interior frame material is either "PVC Capped Inside" or
        ' "Aluminum Interior".
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.rvtAnswer, winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.rsWindow, "Frame", "Interior Frame Material")) = "PVC Capped Inside" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.rvtAnswer, winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.rsWindow, "Frame", "Interior Frame Material")) = "Aluminum Interior" Then rc = GetWindowPartValue_Case390_R75767(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75775, , , , , )
        ' In VB, AndAlso binds tighter than OrElse, so this is four alternatives, each requiring
        ' Jamb Width "Other (Jamb Extension Included)". The extension must be 8 1/4 or 9 1/4
        ' extended to interior, or Custom with an overall width of exactly 8.25 or 9.25.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.rvtAnswer, winProps.QV15_Frame_CustomJambOverallWidthFloatValue, RuleSections.rsWindow, "Frame", "Custom Jamb Overall Width")) = 8.25 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.rvtAnswer, winProps.QV15_Frame_CustomJambOverallWidthFloatValue, RuleSections.rsWindow, "Frame", "Custom Jamb Overall Width")) = 9.25 Then rc = GetWindowPartValue_Case390_R75775(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75780, , , , , )
        ' Rule 75780 applies for an extension of 9 3/4 or 10 extended to interior, both under the
        ' "Other (Jamb Extension Included)" jamb width.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" Then rc = GetWindowPartValue_Case390_R75780(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75785, , , , , )
        ' For a Custom extension, this test (width <= 9.25) and the next (width > 9.25) split the
        ' range, so at most one of 75785 and 75790 runs. With a width of 8.25 or 9.25, rule 75775
        ' above has already changed rc before 75785 runs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.rvtAnswer, winProps.QV15_Frame_CustomJambOverallWidthFloatValue, RuleSections.rsWindow, "Frame", "Custom Jamb Overall Width")) <= 9.25 Then rc = GetWindowPartValue_Case390_R75785(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75790, , , , , )
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV13_Frame_JambWidthAnswer, RuleSections.rsWindow, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.rvtAnswer, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.rsWindow, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.rvtAnswer, winProps.QV15_Frame_CustomJambOverallWidthFloatValue, RuleSections.rsWindow, "Frame", "Custom Jamb Overall Width")) > 9.25 Then rc = GetWindowPartValue_Case390_R75790(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        oRule.SetMainProperties(75795, , , , , )
        ' The last rule in the order: it runs only when the Brickmould or Nail Fin answer is "Nail
        ' Fin Only".
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.rvtAnswer, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.rsWindow, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then rc = GetWindowPartValue_Case390_R75795(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        ' The returned value reflects every rule that matched. oRule is left pointing at 75795,
        ' the last number set.
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc outright with a fixed value chosen by call-frame width, logging each replacement
    ''' with bhaReplace. When no width condition holds, rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75545(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim retString As String = String.Empty
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        ' Widths 4, 5 and 6 share one outcome, so evaluation stops at the first that is true.
        ' Example: if width 4 holds, the width 5 and width 6 conditions are never evaluated for
        ' this winProps.
        If Not winProps.CF_isCallFrameWidth4 Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
        End If
        If Not winProps.CF_isCallFrameWidth4 AndAlso Not winProps.CF_isCallFrameWidth5 Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
        End If
        ' OrElse stops at the first true flag, so a width 5 or 6 flag left unevaluated above is
        ' never read. Any of the three gives "270" under rule 73916.
        If winProps.CF_isCallFrameWidth4 OrElse winProps.CF_isCallFrameWidth5 OrElse winProps.CF_isCallFrameWidth6 Then
            retString = "270"
            rc = retString
            AddHistoryLogEntryStandardValueRule(73916, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "270")
        End If

        ' Widths 7, 8, 9, 10 and 12 are each evaluated and tested independently. Each match
        ' overwrites rc, so the last matching width wins.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If winProps.CF_isCallFrameWidth7 Then
            retString = "311"
            rc = retString
            AddHistoryLogEntryStandardValueRule(75762, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "311")
        End If
        If winProps.CFNotSet_isCallFrameWidth8 Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        ' Example: if widths 7 and 8 both hold, rc becomes "311" and then "338". Both replacements
        ' are logged.
        If winProps.CF_isCallFrameWidth8 Then
            retString = "338"
            rc = retString
            AddHistoryLogEntryStandardValueRule(75546, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "338")
        End If
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If winProps.CF_isCallFrameWidth9 Then
            retString = "600"
            rc = retString
            AddHistoryLogEntryStandardValueRule(75764, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "600")
        End If
        If winProps.CFNotSet_isCallFrameWidth10 Then
            winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth10 = False
        End If
        ' Width 10 gives "660", and only width 12 below can still replace it.
        If winProps.CF_isCallFrameWidth10 Then
            retString = "660"
            rc = retString
            AddHistoryLogEntryStandardValueRule(75765, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "660")
        End If
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        If winProps.CF_isCallFrameWidth12 Then
            retString = "720"
            rc = retString
            AddHistoryLogEntryStandardValueRule(75766, rc, AssemblyID, , PartID, , BomHistoryActions.bhaReplace, BomHistoryTargets.bhtPart, "720")
        End If

        ' The result is the value of the last matching width, or the incoming rc when none
        ' matched.
        Return rc
    End Function

End Class
