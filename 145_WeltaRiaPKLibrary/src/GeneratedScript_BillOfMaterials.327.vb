' Builds one instruction value string for window case 848 by running fixed rule checks against the
' answers held in a WindowInfo_WNAIV848 object. GetWindowInstructionValue_Case848_R70001 is the
' entry point. It sets a four-character prefix from the series and the product branding, then
' passes the growing string rc to smaller helper functions that append color codes, and finally
' appends a fixed trailing code. Each shown helper takes rc by value and returns the extended
' string, so the caller must assign the result back or the appended text is lost. All rules share
' one oRule object, which is re-targeted before each rule, and each change to rc is logged with
' the rule id, the action and the value written.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the case 848 value in three stages: three mutually exclusive prefix rules, then
    ''' conditional color-suffix groups, then an unconditional trailing code. Example: series 5 with
    ''' branding Omega and base color Cream White #137, and neither assembly-name condition true,
    ''' gives O--- from rule 69995, VC from R82444 and HFB from the final block, so the result is
    ''' O---VCHFB. If the series is none of 5, 6, 18 or 21, no prefix rule fires and the incoming rc
    ''' is kept as the start of the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R70001(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' sValue holds only the piece most recently written. The result itself builds up in rc.
        Dim sValue As String = String.Empty

        '... Rule 69994
        Dim iRuleSetRuleID As Integer = 69994
        ' The shared oRule gets this rule's id before any lookup that passes oRule. Value-writing
        ' rules in this file pass 848 in the third slot, while the grouping rules 87210, 87213,
        ' 87220 and 87216 pass 0. Moving a lookup above this call would run it with oRule still
        ' set for the previous rule.
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' Rule 69994 is an OR of three AND groups, one each for series 5, 6 and 21, and each group
        ' also requires the branding to be neither Omega nor Classic. The series test comes first
        ' so that the branding lookups are skipped when the series does not match.
        Dim bAnd_59998 As Boolean = winProps.iSeriesID = 5
        ' The pattern "If b Then b = ..." acts as a manual short-circuit: the next lookup runs
        ' only while every earlier test in the group has passed.
        If bAnd_59998 Then bAnd_59998 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Omega"
        ' Both exclusions must hold, so any branding answer other than these two labels passes
        ' this group.
        If bAnd_59998 Then bAnd_59998 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Classic"
        ' The OR result is seeded with the series-5 group. Each later group is tried only while
        ' nothing has matched yet.
        Dim bOr_59997 As Boolean = bAnd_59998
        ' The block is skipped as soon as an earlier group matched, which gives OrElse behavior
        ' without running the lookups that are not needed.
        If Not bOr_59997 Then
            Dim bAnd_59999 As Boolean = winProps.iSeriesID = 6
            If bAnd_59999 Then bAnd_59999 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Omega"
            If bAnd_59999 Then bAnd_59999 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Classic"
            ' bOr_59997 is False whenever this block runs, so after this line it equals
            ' bAnd_59999.
            bOr_59997 = bOr_59997 OrElse bAnd_59999
        End If
        If Not bOr_59997 Then
            Dim bAnd_60000 As Boolean = winProps.iSeriesID = 21
            If bAnd_60000 Then bAnd_60000 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Omega"
            If bAnd_60000 Then bAnd_60000 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) <> "Classic"
            bOr_59997 = bOr_59997 OrElse bAnd_60000
        End If
        ' rc is replaced, not appended, so any text that came in through rc is discarded. The
        ' history entry uses the Clear action to match. Example: series 21 with a branding answer
        ' other than Omega or Classic sets rc to S---.
        If bOr_59997 Then
            sValue = "S---"
            rc = sValue
            'macro
            AddHistoryLogEntryStandardValueRule(69994, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Clear, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "S---")
        End If


        '... Rule 69995
        iRuleSetRuleID = 69995
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' Rule 69995 is the complement of 69994 within series 5, 6 and 21. It fires when the
        ' branding is exactly Classic or Omega, using six groups, one for each series and label
        ' pair. For one fixed series and answer, at most one of the two rules writes rc.
        Dim bAnd_60001 As Boolean = winProps.iSeriesID = 5
        If bAnd_60001 Then bAnd_60001 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Classic"
        ' The OR is seeded with the series 5 / Classic group. The remaining five groups follow the
        ' same If Not chain.
        Dim bOr_60004 As Boolean = bAnd_60001
        If Not bOr_60004 Then
            Dim bAnd_60002 As Boolean = winProps.iSeriesID = 5
            If bAnd_60002 Then bAnd_60002 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Omega"
            bOr_60004 = bOr_60004 OrElse bAnd_60002
        End If
        If Not bOr_60004 Then
            Dim bAnd_60003 As Boolean = winProps.iSeriesID = 6
            If bAnd_60003 Then bAnd_60003 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Classic"
            bOr_60004 = bOr_60004 OrElse bAnd_60003
        End If
        If Not bOr_60004 Then
            Dim bAnd_60005 As Boolean = winProps.iSeriesID = 6
            If bAnd_60005 Then bAnd_60005 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Omega"
            bOr_60004 = bOr_60004 OrElse bAnd_60005
        End If
        If Not bOr_60004 Then
            Dim bAnd_60006 As Boolean = winProps.iSeriesID = 21
            If bAnd_60006 Then bAnd_60006 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Classic"
            bOr_60004 = bOr_60004 OrElse bAnd_60006
        End If
        If Not bOr_60004 Then
            Dim bAnd_60007 As Boolean = winProps.iSeriesID = 21
            If bAnd_60007 Then bAnd_60007 = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Unanswered, "Unit Type", "Product Branding")) = "Omega"
            bOr_60004 = bOr_60004 OrElse bAnd_60007
        End If
        ' rc is replaced with O---. Rules 69994 and 69995 cannot both match the same answer, so
        ' their order does not change the prefix.
        If bOr_60004 Then
            sValue = "O---"
            rc = sValue
            'macro
            AddHistoryLogEntryStandardValueRule(69995, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Clear, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "O---")
        End If


        '... Rule 69996
        If winProps.iSeriesID = 18 Then
            ' Rule 69996 sets the L--- prefix for series 18 alone, with no branding check. No
            ' SetMainProperties call comes first, because no lookup here passes oRule.
            sValue = "L---"
            rc = sValue
            'macro
            AddHistoryLogEntryStandardValueRule(69996, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Clear, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "L---")
        End If


        ' Series 18 skips the base-color suffix, so an L--- prefix is never followed by VW or VC.
        ' Every other series goes through R82444, including series that got no prefix.
        If Not winProps.iSeriesID = 18 Then
            'subcase
            rc = GetWindowInstructionValue_Case848_R82444(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The custom condition is computed at most once per winProps. The CFNotSet flag marks the
        ' value as not yet cached, and clearing the flag after storing the result makes later
        ' calls reuse CF_DoesAssemblyNameContainExteriorRow. Leaving the flag True would force the
        ' condition to be evaluated again on each call.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' The exterior-row suffixes are appended before the interior-row ones. If both
        ' assembly-name conditions hold, both groups append, in that order.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            'subcase
            rc = GetWindowInstructionValue_Case848_R84483(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' This uses the same once-only caching as the exterior-row condition above, with its own
        ' pair of fields on winProps.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        ' This group is tested independently of the exterior-row result, not as an else branch.
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            'subcase
            rc = GetWindowInstructionValue_Case848_R84484(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '... Else
        If True Then
            ' This Else block always runs, so HFB is always the last code appended, whatever the
            ' earlier rules did. It is logged as Concatenate under rule id 70002, and that id is
            ' never set on oRule here.
            sValue = "HFB"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(70002, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "HFB")
        End If


        ' The returned string is the prefix (or the incoming rc), then any color suffixes, then
        ' HFB.
        Return rc
    End Function

    ''' <summary>
    ''' R82444 appends a base-color code: VW for White #141 and VC for Cream White #137. Any other
    ''' value leaves rc unchanged. The caller must store the return value, because rc is passed by
    ''' value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R82444(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        '... Rule 82443
        Dim iRuleSetRuleID As Integer = 82443
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' The answer is compared to the full label text, including the number, so a label that
        ' differs in any character does not match.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Unanswered, "Base Color", "Base Color")) = "White #141" Then
            sValue = "VW"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(82443, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "VW")
        End If


        '... Rule 82445
        iRuleSetRuleID = 82445
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' A single answer can match at most one of these two labels, so rc gains at most two
        ' characters here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Unanswered, "Base Color", "Base Color")) = "Cream White #137" Then
            sValue = "VC"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(82445, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "VC")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' R84483 chooses one of two exterior-row color routines by the paint answer. No, Unanswered
    ''' and Interior go to R87210, which reads the aluminum base color. Exterior and both Yes
    ''' answers go to R87213, which reads the painted color. The two answer sets do not overlap, so
    ''' at most one routine runs, and any other answer appends nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R84483(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        '... Rule 87210
        Dim iRuleSetRuleID As Integer = 87210
        ' Grouping rules like this one pass 0 in the third slot, where value-writing rules pass
        ' 848.
        oRule.SetMainProperties(iRuleSetRuleID, 0, 0, 0, 0, 0)

        ' The OR chain uses "If Not b Then b = ..." and stops looking up as soon as one label
        ' matches.
        Dim bOr_87211 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "No"
        If Not bOr_87211 Then bOr_87211 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Unanswered"
        If Not bOr_87211 Then bOr_87211 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Interior"
        If bOr_87211 Then
            ' The sub-routine's return value replaces rc, so the codes it appends carry forward to
            ' the second check and to the caller.
            rc = GetWindowInstructionValue_Case848_R87210(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '... Rule 87213
        iRuleSetRuleID = 87213
        oRule.SetMainProperties(iRuleSetRuleID, 0, 0, 0, 0, 0)

        ' These are the paint answers that mean painted exterior. They are the complement of the
        ' three answers tested for rule 87210.
        Dim bOr_87214 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Exterior"
        If Not bOr_87214 Then bOr_87214 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        If Not bOr_87214 Then bOr_87214 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        If bOr_87214 Then
            rc = GetWindowInstructionValue_Case848_R87213(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' R87210 maps the exterior aluminum base color to a two-letter code: White (K-1285) to WH,
    ''' Commercial Brown (K-7390) to BR, Black (K-90421) to BK and Clear Anodized to AN. An
    ''' unmatched value appends nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R87210(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        '... Rule 87225
        Dim iRuleSetRuleID As Integer = 87225
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' Each rule in this routine reads the same answer again and tests a different label, so
        ' for one answer at most one code is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unanswered, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
            sValue = "WH"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87225, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "WH")
        End If


        '... Rule 87226
        iRuleSetRuleID = 87226
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unanswered, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            sValue = "BR"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87226, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "BR")
        End If


        '... Rule 87227
        iRuleSetRuleID = 87227
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unanswered, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            sValue = "BK"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87227, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "BK")
        End If


        '... Rule 87228
        iRuleSetRuleID = 87228
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' The Clear Anodized rule is the last check, so its AN code is written only when none of
        ' the colored labels matched.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unanswered, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            sValue = "AN"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87228, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "AN")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' R87213 picks the color field by paint answer: Exterior and Yes (Different) read the QV10
    ''' exterior color, while Yes (Same) reads the QV11 paint color. It appends WH when that color
    ''' is neither commercial brown nor black, BR when it is brown and BK when it is black. R84483
    ''' calls this only for those three paint answers, so for a fixed set of answers exactly one
    ''' code is appended. Example: Yes (Same) with paint color A-23 gentek black fails rules 87212
    ''' and 87214, then matches 87215 and appends BK.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R87213(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        '... Rule 87212
        Dim iRuleSetRuleID As Integer = 87212
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' WH rule, Exterior group: paint must be Exterior and the exterior color must be neither
        ' black nor brown. The color lookups run only when the paint test passed.
        Dim bAnd_87218 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Exterior"
        If bAnd_87218 Then bAnd_87218 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
        If bAnd_87218 Then bAnd_87218 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
        Dim bOr_87219 As Boolean = bAnd_87218
        If Not bOr_87219 Then
            ' The Same group checks the QV11 paint color instead of the exterior color. It tests
            ' the same two exclusions in reverse order, which does not change the result.
            Dim bAnd_87220 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
            If bAnd_87220 Then bAnd_87220 = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Unanswered, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown"
            If bAnd_87220 Then bAnd_87220 = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Unanswered, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
            bOr_87219 = bOr_87219 OrElse bAnd_87220
        End If
        If Not bOr_87219 Then
            ' The Different group reads the exterior color, just as the Exterior group does.
            Dim bAnd_87222 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
            If bAnd_87222 Then bAnd_87222 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
            If bAnd_87222 Then bAnd_87222 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
            bOr_87219 = bOr_87219 OrElse bAnd_87222
        End If
        If bOr_87219 Then
            sValue = "WH"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87212, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "WH")
        End If


        '... Rule 87214
        iRuleSetRuleID = 87214
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' BR rule: this is the same three-way split by paint answer, but each group requires the
        ' relevant color to equal A-19 gentek commercial brown.
        Dim bAnd_87224 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Exterior"
        If bAnd_87224 Then bAnd_87224 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        Dim bOr_87225 As Boolean = bAnd_87224
        If Not bOr_87225 Then
            Dim bAnd_87226 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
            If bAnd_87226 Then bAnd_87226 = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Unanswered, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
            bOr_87225 = bOr_87225 OrElse bAnd_87226
        End If
        If Not bOr_87225 Then
            Dim bAnd_87227 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
            If bAnd_87227 Then bAnd_87227 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
            bOr_87225 = bOr_87225 OrElse bAnd_87227
        End If
        If bOr_87225 Then
            sValue = "BR"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87214, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "BR")
        End If


        '... Rule 87215
        iRuleSetRuleID = 87215
        oRule.SetMainProperties(iRuleSetRuleID, 0, 848, 0, 0, 0)

        ' BK rule: the same split again, requiring the relevant color to equal A-23 gentek black.
        ' Together with the two rules above, this covers every color value for these paint
        ' answers.
        Dim bAnd_87228 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Exterior"
        If bAnd_87228 Then bAnd_87228 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        Dim bOr_87229 As Boolean = bAnd_87228
        If Not bOr_87229 Then
            Dim bAnd_87230 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
            If bAnd_87230 Then bAnd_87230 = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Unanswered, "Color / Finish", "Paint Color")) = "A-23 gentek black"
            bOr_87229 = bOr_87229 OrElse bAnd_87230
        End If
        If Not bOr_87229 Then
            Dim bAnd_87231 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
            If bAnd_87231 Then bAnd_87231 = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Unanswered, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
            bOr_87229 = bOr_87229 OrElse bAnd_87231
        End If
        If bOr_87229 Then
            sValue = "BK"
            rc &= sValue
            'macro
            AddHistoryLogEntryStandardValueRule(87215, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Exterior, "BK")
        End If


        ' rc comes back with exactly one of WH, BR or BK added after any earlier text.
        Return rc
    End Function

    ''' <summary>
    ''' R84484 mirrors R84483 for the interior row, with the paint-answer sets swapped. No,
    ''' Unanswered and Exterior go to R87220, and Interior and both Yes answers go to R87216. The
    ''' sets do not overlap, so at most one of the two routines runs for a given paint answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R84484(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV848, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        '... Rule 87220
        Dim iRuleSetRuleID As Integer = 87220
        ' This is a grouping rule with 0 in the third slot, like rule 87210.
        oRule.SetMainProperties(iRuleSetRuleID, 0, 0, 0, 0, 0)

        Dim bOr_87221 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "No"
        If Not bOr_87221 Then bOr_87221 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Unanswered"
        If Not bOr_87221 Then bOr_87221 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Exterior"
        If bOr_87221 Then
            rc = GetWindowInstructionValue_Case848_R87220(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '... Rule 87216
        iRuleSetRuleID = 87216
        oRule.SetMainProperties(iRuleSetRuleID, 0, 0, 0, 0, 0)

        ' These three answers are the complement of the set tested for rule 87220 above.
        Dim bOr_87217 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Interior"
        If Not bOr_87217 Then bOr_87217 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        If Not bOr_87217 Then bOr_87217 = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unanswered, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        If bOr_87217 Then
            rc = GetWindowInstructionValue_Case848_R87216(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' If neither paint set matches, rc is returned as it came in.
        Return rc
    End Function


End Class
