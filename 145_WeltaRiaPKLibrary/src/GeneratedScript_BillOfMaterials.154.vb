' Builds bill-of-materials instruction values for a window by testing ordered rules against the
' window's question answers and dimensions. Before each rule, the shared BOMRule's main properties
' are set; the rule then reads answers through CSRuleVariableValue and, when it applies, writes a
' value into the running result and logs a history entry under a rule number. The Case 45 helpers
' take an incoming string and append suffixes to it. Case 263 assigns instead, so a later
' applicable rule replaces an earlier one and the last match wins. Custom conditions are computed
' at most once per window-info object, cached in a CF_ field and guarded by a CFNotSet_ flag.
Imports WeltaRia
Imports ZALDETIA.DesignerUtilities
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Helper Routines"

    ''' <summary>
    ''' Appends exactly one of "-1P" or "-2P" to rc, because the 80711 test is the complement of the
    ''' path that reaches the "-1P" helper. Trace: height 80, thickness 1 1/4", White (#141), width
    ''' 70, custom condition false and a standard jamb gives "-1P". Change the width to 76, or make
    ''' the jamb non-standard, and the result is "-2P". rc is passed by value, so the caller must
    ''' use the returned string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case45_R80707(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV45, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNAIV45, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty
        ' The rule properties are set before the test, so the answer reads below happen under this
        ' rule's context.
        oRule.SetMainProperties(80708, 0, 0, 0, 0, 0)
        ' All four limits must hold together. Both bounds are inclusive, so a panel height of
        ' exactly 82.625 still qualifies.
        If ((winProps.DV6_PanelHeightValue <= 82.625) AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.UnitQA, "Frame", "Frame Thickness")) = "1 1/4""" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV9_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso
            (wsProps.DV10_OverallFrameWidthValue <= 74.625)) Then
            ' Evaluates the custom condition lazily and only once. Later rules reuse the cached
            ' CF_ value instead of calling CustomCondition again.
            If winProps.CFNotSet_A11I481Cbx Then
                winProps.CF_A11I481Cbx = CustomCondition("A11I481Cbx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cbx = False
            End If
            ' The helper may append "-1P". Its returned string replaces rc, so the append survives
            ' into the 80711 check and the final return.
            If Not winProps.CF_A11I481Cbx Then
                rc = GetWindowInstructionValue_Case45_R80708(AssemblyID, InstructionID, rc, oRule, winProps, wsProps, oAttributes)
            End If
        End If
        ' Rule 80711 runs whether or not the first block matched, so it repeats the lazy
        ' evaluation. This covers the case where the first block short-circuited before the custom
        ' condition was ever computed.
        oRule.SetMainProperties(80711, 0, 45, 0, 0, 0)
        If (winProps.CFNotSet_A11I481Cbx) Then
            winProps.CF_A11I481Cbx = CustomCondition("A11I481Cbx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I481Cbx = False
        End If
        ' Each clause negates one requirement of the "-1P" path, including the jamb list that the
        ' helper checks. The suffix is therefore added whenever that path did not or could not
        ' append "-1P", given that the answers don't change between the two checks.
        If winProps.CF_A11I481Cbx OrElse
            (CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso
             CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) <> "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso
             CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)") OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.UnitQA, "Frame", "Frame Thickness")) <> "1 1/4""" OrElse
            (winProps.DV6_PanelHeightValue > 82.625) OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV9_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) <> "White (#141)" OrElse
            (wsProps.DV10_OverallFrameWidthValue > 74.625) Then
            sVal = "-2P"
            ' Uses the Append action because the suffix extends whatever text the caller passed in
            ' rather than replacing it.
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(80711, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Subunit, "-2P")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-1P" only when the jamb width answer is one of the three standard, no-extension
    ''' widths. Otherwise rc comes back unchanged, and the caller's 80711 rule adds "-2P" instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case45_R80708(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV45, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNAIV45, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty
        oRule.SetMainProperties(80705, 0, 45, 0, 0, 0)
        ' The comparisons are exact string matches on display names, including the inch marks and
        ' the parenthesised text. Any other wording falls through with no suffix.
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswerDisplayName, winProps.QV11_Frame_JambWidthAnswer, RuleSections.UnitQA, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" Then
            sVal = "-1P"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(80705, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Subunit, "-1P")
        End If
        Return rc
    End Function

#End Region

    ''' <summary>
    ''' Picks one value for the instruction by running the rules below in order. Each applicable
    ''' rule overwrites rc rather than appending, so precedence goes to the rule that appears later.
    ''' The result is an empty string when no rule applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case263(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oVSAWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp

        ' The rule object carries the window, its parent wrapping and its grille app, and is
        ' reused for every rule below. Only its main and lookup properties change between rules.
        Dim oRule As New BOMRule()
        oRule.Window = SourceWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim sVal As String = ""
        Dim oVal As String = String.Empty
        Dim bRuleApplies As Boolean
        ' Get shortcut references to the properties in the WindowInfo structure.
        Dim wndProps As New WindowInfo_WNAIV263(SourceWindow)
        Dim wndAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The unconditional paint answers are tried first. The costlier custom condition is only
        ' reached through the fallback below, when iPType is 1 and the paint answer is "Exterior".
        oRule.SetMainProperties(10943, 0, 263, 0, 0, 0) 'W141
        bRuleApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "No" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Interior"
        If Not bRuleApplies Then
            bRuleApplies = (wndProps.iPType = 1 AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Exterior")
            If bRuleApplies Then
                ' The flag guard ensures CustomCondition runs at most once. If it already ran for
                ' an earlier rule, the cached result is used.
                If wndProps.CFNotSet_HasOutswingMainWindow Then
                    wndProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(wndAttributes))
                    wndProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bRuleApplies = wndProps.CF_HasOutswingMainWindow
            End If
        End If
        ' Uses the Add action because the value replaces rc instead of extending it.
        If bRuleApplies Then
            oVal = "W141"
            rc = oVal
            AddHistoryLogEntryStandardValueRule(10943, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "W141")
        End If
        ' This rule mirrors 10943 but also requires a Cream White (#137) frame options color. When
        ' both match, for example paint "No" with Cream White, "W141" is replaced by "W137".
        oRule.SetMainProperties(42944, 0, 263, 0, 0, 0) 'W137
        bRuleApplies = (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "No") OrElse
            (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Interior")
        ' The fallback follows the same pattern as 10943: iPType 1 and Exterior paint, gated by
        ' the cached outswing condition.
        If Not bRuleApplies Then
            bRuleApplies = (wndProps.iPType = 1 AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Exterior")
            If bRuleApplies Then
                If wndProps.CFNotSet_HasOutswingMainWindow Then
                    wndProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(wndAttributes))
                    wndProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bRuleApplies = wndProps.CF_HasOutswingMainWindow
            End If
        End If
        If bRuleApplies Then
            oVal = "W137"
            rc = oVal
            AddHistoryLogEntryStandardValueRule(42944, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "W137")
        End If
        ' The value comes from the window's current answer to the "Exterior Aluminum Base Color"
        ' question rather than from a fixed code.
        oRule.SetMainProperties(74059, 0, 263, 0, 0, 0)
        ' The IsNullOrEmpty check runs before IndexOf, so an empty or missing base type skips the
        ' rule without calling IndexOf. The match ignores case, so "Sliding" qualifies.
        If (wndProps.iPType = 1 AndAlso Not String.IsNullOrEmpty(wndProps.sBasePType) AndAlso wndProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) > -1 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.UnitQA, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside") Then
            oVal = GetWindowQuestionCurrentAnswerDisplayName(wndAttributes, "Base Color", "Exterior Aluminum Base Color")
            rc = oVal
            AddHistoryLogEntryVirtualFunctionRule(74059, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Get Question Current Answer Display Name (Window)", "Base Color", "Exterior Aluminum Base Color")
        End If
        oRule.SetMainProperties(10944, 0, 263, 0, 0, 0)
        ' The paint answer is read under the UnitQA section for the test. The colour answer is
        ' then re-read under the LookupTables section, after the lookup properties have been set.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.LookupTables, "Color / Finish", "Paint Color"))
            ' The chosen paint colour display name is used as the key into lookup attribute "88".
            ' The looked-up result, not the colour name, becomes rc.
            oVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "88")
            rc = oVal
            AddHistoryLogEntryLookupTableRule(10944, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Paint Color")
        End If
        oRule.SetMainProperties(10948, 0, 263, 0, 0, 0)
        ' Either paint answer qualifies only when the exterior is painted all one colour. The key
        ' then comes from the exterior colour answer, looked up in attribute "166".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Exterior" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") OrElse
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV2_ColorFinish_PaintAnswer, RuleSections.UnitQA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") Then
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.LookupTables, "Color / Finish", "Exterior Color"))
            oVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "166")
            rc = oVal
            AddHistoryLogEntryLookupTableRule(10948, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Paint Exterior Color")
        End If
        oRule.SetMainProperties(10950, 0, 263, 0, 0, 0)
        ' With different exterior colours, the frame paint colour answer is both the guard (not
        ' "No Paint") and the key into attribute "539".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Frame Paint Colors")) <> "No Paint") Then
            oRule.SetLookupProperties(439, 539, "Paint Exterior Frame Stopper Color Code2")
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.LookupTables, "Color / Finish", "Exterior Frame Paint Colors"))
            oVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "539")
            rc = oVal
            AddHistoryLogEntryLookupTableRule(10950, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Paint Exterior Frame Stopper Color Code2")
        End If
        oRule.SetMainProperties(82830, 0, 263, 0, 0, 0)
        ' Same pattern as 10950, limited to wood exterior frames and keyed by the stopper colour
        ' answer in attribute "167". Coming later, it overrides 10950 when both apply.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.UnitQA, "Frame", "Exterior Frame Material")) = "Wood" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV10_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Frame Stopper Color")) <> "No Paint") Then
            oRule.SetLookupProperties(142, 167, "Paint Exterior Frame Stopper Color Code")
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV10_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.LookupTables, "Color / Finish", "Exterior Frame Stopper Color"))
            oVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "167")
            rc = oVal
            AddHistoryLogEntryLookupTableRule(82830, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Paint Exterior Frame Stopper Color Code")
        End If
        ' Covers the different-colours case where the frame is left unpainted. A White (#141)
        ' frame options color falls back to the fixed code "W141".
        oRule.SetMainProperties(50540, 0, 263, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint") Then
            oVal = "W141"
            rc = oVal
            AddHistoryLogEntryStandardValueRule(50540, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "W141")
        End If
        ' The Cream White counterpart of 50540. The two are mutually exclusive because they test
        ' different frame options colors.
        oRule.SetMainProperties(62009, 0, 263, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.UnitQA, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.UnitQA, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint") Then
            oVal = "W137"
            rc = oVal
            AddHistoryLogEntryStandardValueRule(62009, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "W137")
        End If
        ' Needs no answer comparisons, only iPType 1 and the cached outswing condition. When it
        ' applies, it overrides every colour rule above.
        bRuleApplies = (wndProps.iPType = 1)
        If bRuleApplies Then
            If wndProps.CFNotSet_HasOutswingMainWindow Then
                wndProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(wndAttributes))
                wndProps.CFNotSet_HasOutswingMainWindow = False
            End If
            bRuleApplies = wndProps.CF_HasOutswingMainWindow
        End If
        If bRuleApplies Then
            ' Copies the "Exterior Frame Color" instruction value from the current assembly, so
            ' this instruction takes the same colour the frame received.
            oVal = GetOtherAssemblyInstructionValue(wndAttributes, "Current Assembly", "Exterior Frame Color")
            rc = oVal
            AddHistoryLogEntryVirtualFunctionRule(79841, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If
        oRule.SetMainProperties(79811, 0, 263, 0, 0, 0)
        ' The last rule, so a Mastergrain frame overrides every earlier value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_MastergrainFrameAnswer", RuleVariableTypes.QuestionAnswerDisplayName, wndProps.QV12_UnitType_MastergrainFrameAnswer, RuleSections.UnitQA, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame") Then
            ' Sets a single space rather than an empty string, so the result is non-empty text. A
            ' caller can tell this case apart from "no rule applied".
            oVal = " "
            rc = oVal
            AddHistoryLogEntryStandardValueRule(79811, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Subunit, " ")
        End If
        ' Returns the value of the last applicable rule, or an empty string if none matched.
        Return rc
    End Function

End Class
