' Computes the string value of window bill-of-materials instructions for cases 773 and 1134. It
' does this by chaining rule functions that each take the current value rc, may overwrite it, and
' pass it on, so a later matching rule replaces what an earlier one set. Named custom conditions
' are cached on the shared winProps object through CF_/CFNotSet_ flag pairs: CustomCondition runs
' only on first use, and every later rule function reuses the stored result. Before answers are
' read through CSRuleVariableValue, oRule is given its rule ID with SetMainProperties. Each value
' assignment is recorded with an AddHistoryLogEntry call under the rule ID that produced it.
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies four case 773 rule groups in a fixed order: 67385 ("3"), 90480 ("4"), 90194 ("4"), a
    ''' series-based thickness dispatch, and finally 67377 ("3"). Because each group overwrites rc,
    ''' the last one that matches decides the result. Example: iBasePType 25, iSeriesID 5,
    ''' DV1_FrameWidthValue 130. Rule 67385 matches because the type is not 24, giving "3". Rule
    ''' 90480 matches the second width test (130 &gt; 125.125), giving "4". R67402 then runs because
    ''' the series is neither 1 nor 18.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773_R70262(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV773, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rsStandardValue As String = String.Empty
        ' Rule 67385 reduces to "not (iBasePType 24 and IsCallWidth8)": type 24 matches only when
        ' the custom condition is false, and any other type matches through the fallback below.
        Dim bCondition As Boolean = winProps.iBasePType = 24

        If bCondition Then
            If winProps.CFNotSet_IsCallWidth8 Then
                ' Evaluated once and cached; the same flag pair is reused by rule 90480 below, so
                ' IsCallWidth8 costs at most one CustomCondition call here.
                winProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsCallWidth8 = False
            End If
            bCondition = Not winProps.CF_IsCallWidth8
        End If
        If Not bCondition Then
            ' Reached when the type is 24 and IsCallWidth8 is true, where this yields False;
            ' reached too when the type is not 24, where it yields True.
            bCondition = Not (winProps.iBasePType = 24)
        End If
        If bCondition Then
            rsStandardValue = "3"
            ' Replaces whatever rc the caller passed in, even a non-empty value.
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(67385, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "3")
        End If

        ' Rule 90480 is an OR chain written as successive "If Not bCondition" steps, so each later
        ' disjunct, and any custom condition it needs, is evaluated only while no earlier one has
        ' matched.
        bCondition = winProps.iBasePType = 24
        If bCondition Then
            If winProps.CFNotSet_IsCallWidth8 Then
                winProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsCallWidth8 = False
            End If
            ' With type 24, a true IsCallWidth8 already matches here; this is exactly the case
            ' rule 67385 rejected, so the two rules split type 24 between "3" and "4".
            bCondition = winProps.CF_IsCallWidth8
        End If
        If Not bCondition Then
            ' Comparisons are strict: a frame width of exactly 83.375 does not match; 83.4 does,
            ' provided the series is not 2, 19, 23 or 24.
            bCondition = winProps.iSeriesID <> 2 AndAlso winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.iBasePType = 24 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.DV1_FrameWidthValue > 83.375
        End If
        If Not bCondition Then
            ' Same series exclusions as above, but for iBasePType 25 with the larger strict
            ' threshold of 125.125.
            bCondition = winProps.iSeriesID <> 2 AndAlso winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.iBasePType = 25 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.DV1_FrameWidthValue > 125.125
        End If
        If Not bCondition Then
            ' Only series 18 with type 24 consults IsCallWidth82; for other series the custom
            ' condition is not evaluated at all.
            bCondition = winProps.iBasePType = 24 AndAlso winProps.iSeriesID = 18
            If bCondition Then
                If winProps.CFNotSet_IsCallWidth82 Then
                    winProps.CF_IsCallWidth82 = CustomCondition("IsCallWidth82", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsCallWidth82 = False
                End If
                bCondition = winProps.CF_IsCallWidth82
            End If
        End If
        If Not bCondition Then
            ' Uses >= rather than >, so a frame width of exactly 85 matches when
            ' DV2_CallWidthValue is negative.
            bCondition = winProps.iBasePType = 24 AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 85
        End If
        If Not bCondition Then
            ' Height counterpart of the width test above, on DV3_CallHeightValue and
            ' DV4_FrameHeightValue, with a strict 81.5 limit.
            bCondition = winProps.iBasePType = 24 AndAlso winProps.DV3_CallHeightValue < 0 AndAlso winProps.DV4_FrameHeightValue > 81.5
        End If
        If Not bCondition Then
            bCondition = winProps.iBasePType = 25 AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 126.5
        End If
        If Not bCondition Then
            ' Any type 25 falls back to the cached IsCallWidth12 condition, whatever its widths.
            bCondition = winProps.iBasePType = 25
            If bCondition Then
                If winProps.CFNotSet_IsCallWidth12 Then
                    winProps.CF_IsCallWidth12 = CustomCondition("IsCallWidth12", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsCallWidth12 = False
                End If
                bCondition = winProps.CF_IsCallWidth12
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iBasePType = 26 AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 168
        End If
        If bCondition Then
            rsStandardValue = "4"
            rc = rsStandardValue
            ' Logged under 90480 with the literal "4", matching the value just assigned to rc.
            AddHistoryLogEntryStandardValueRule(90480, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "4")
        End If

        ' Sets rule 90194 on oRule before the answer reads below, so those CSRuleVariableValue
        ' calls carry this rule's ID instead of one left from an earlier step.
        oRule.SetMainProperties(90194, 0, 773, 0, 0, 0)
        ' Each disjunct of rule 90194 requires series 1, pairs one glazing method answer with a
        ' "Clear" answer for the matching panel, then checks the exterior or interior row
        ' condition for that panel.
        bCondition = winProps.iSeriesID = 1 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Thermo Exterior Single Interior" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.IV, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type"))) = "Clear"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bCondition Then
            ' Same pairing for "Thermo Exterior & Interior" on the exterior panel; the next
            ' disjunct covers the interior panel of that method.
            bCondition = winProps.iSeriesID = 1 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Thermo Exterior & Interior" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.IV, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type"))) = "Clear"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            ' The glazing method answer is read again for each disjunct, so CSRuleVariableValue
            ' may run several times for one call.
            bCondition = winProps.iSeriesID = 1 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Thermo Exterior & Interior" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.IV, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type"))) = "Clear"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            ' Interior-only thermo glazing checks the interior panel glass type and the interior
            ' row condition.
            bCondition = winProps.iSeriesID = 1 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Interior Set Only, Thermo" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.IV, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type"))) = "Clear"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            ' Exterior-only thermo glazing checks the exterior panel glass type and the exterior
            ' row condition.
            bCondition = winProps.iSeriesID = 1 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Exterior Set Only, Thermo" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.IV, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type"))) = "Clear"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If bCondition Then
            rsStandardValue = "4"
            ' Can overwrite a "3" or "4" set above; because the 90194 disjuncts require series 1,
            ' non-series-1 windows keep the earlier result here.
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(90194, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "4")
        End If

        ' This guard and the next are complements, so exactly one of R67402 and R67401 runs for
        ' any series ID.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowInstructionValue_Case773_R67402(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = GetWindowInstructionValue_Case773_R67401(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 67377 comes last, so a "Triple - Sealed Unit" glazing method forces "3" over every
        ' earlier value, including a glass thickness set by the series rules.
        oRule.SetMainProperties(67377, 0, 773, 0, 0, 0)
        If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Triple - Sealed Unit" Then
            rsStandardValue = "3"
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(67377, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "3")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Used for series other than 1 and 18: replaces rc with the current float answer of the Glass
    ''' Thickness question, but only when the visibility condition for that question holds;
    ''' otherwise rc passes through unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773_R67402(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV773, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rsStandardValue As String = String.Empty

        If winProps.CFNotSet_isQuestVisibleGlassGlassThickness Then
            winProps.CF_isQuestVisibleGlassGlassThickness = CustomCondition("isQuestVisibleGlass|GlassThickness", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isQuestVisibleGlassGlassThickness = False
        End If
        If winProps.CF_isQuestVisibleGlassGlassThickness Then
            ' The float value comes back as a string and becomes rc directly, with no rounding or
            ' formatting here.
            rsStandardValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Glass Thickness")
            rc = rsStandardValue
            ' Logged as a virtual-function rule under 67394, recording the lookup name and the
            ' question section and text instead of a literal value.
            AddHistoryLogEntryVirtualFunctionRule(67394, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Glass", "Glass Thickness")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Used for series 1 and 18. It first takes the interior panel thickness, then the exterior
    ''' one; if both row and visibility conditions hold, the exterior value wins because it is
    ''' assigned second. Rule 67894 then forces "0" for the listed glazing methods, overriding
    ''' either thickness.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773_R67401(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV773, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rsStandardValue As String = String.Empty

        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            ' Evaluated unconditionally here; rule 67894 below and the caller's rule 90194 reuse
            ' this cached result through the same flag pair.
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        Dim bCondition As Boolean = winProps.CF_DoesAssemblyNameContainInteriorRow
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness Then
                winProps.CF_isQuestVisibleGlassInteriorPanelGlassThickness = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassThickness", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness = False
            End If
            ' The thickness question is consulted only when the row condition is true, so its
            ' visibility condition may stay unevaluated.
            bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassThickness
        End If
        If bCondition Then
            rsStandardValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Interior Panel Glass Thickness")
            rc = rsStandardValue
            AddHistoryLogEntryVirtualFunctionRule(67400, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Glass", "Interior Panel Glass Thickness")
        End If

        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' bCondition is reused; the interior result is discarded here and the test starts again
        ' from the exterior row condition.
        bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness Then
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassThickness = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassThickness", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassExteriorPanelGlassThickness
        End If
        If bCondition Then
            rsStandardValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Exterior Panel Glass Thickness")
            rc = rsStandardValue
            AddHistoryLogEntryVirtualFunctionRule(67403, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Glass", "Exterior Panel Glass Thickness")
        End If

        ' Rule 67894 sets "0" when a single-glazing method matches its row: Thermo Exterior Single
        ' Interior with the interior row, exterior-only single with the exterior row, or
        ' interior-only single with the interior row.
        oRule.SetMainProperties(67894, 0, 773, 0, 0, 0)
        bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Thermo Exterior Single Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not bCondition Then
            bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Exterior Set Only, Single"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Interior Set Only, Single"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            ' "Single Exterior & Interior" matches on its own, without any row condition. Example:
            ' with that answer, rc becomes "0" even if a thickness was set above.
            bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Single Exterior & Interior"
        End If
        If bCondition Then
            rsStandardValue = "0"
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(67894, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "0")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Sets "3" unconditionally and ignores the incoming rc; the history entry is logged under rule
    ''' 70266.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773_R70267(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV773, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rsStandardValue As String = String.Empty

        If True Then
            rsStandardValue = "3"
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(70266, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "3")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Also sets "3" unconditionally, ignoring the incoming rc, with the history entry logged under
    ''' rule 74743.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773_R74744(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV773, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rsStandardValue As String = String.Empty

        If True Then
            rsStandardValue = "3"
            rc = rsStandardValue
            AddHistoryLogEntryStandardValueRule(74743, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Value, "3")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Entry point for instruction case 1134. It builds the shared rule context (window, its
    ''' wrapping and grille app) plus a WindowInfo_WNAIV1134 and lookup attributes, then runs the
    ''' rule tree only for sliding product types. In every other case it returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim wnd As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim oGrillApp As AGrilleApp = Nothing

        theWrapping = wnd.ParentWrapping
        oGrillApp = wnd.GrilleApp

        Dim oRule As New BOMRule
        oRule.Window = wnd
        oRule.Wrapping = theWrapping
        oRule.GrilleApp = oGrillApp

        ' The winProps object created here is passed down every rule function of this call, so its
        ' cached custom-condition flags live only for this one evaluation.
        Dim winProps As New WindowInfo_WNAIV1134(wnd)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Case-insensitive substring test, so any product type containing "sliding" in any casing
        ' qualifies; a null or empty sPType is skipped before IndexOf is reached.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            rc = GetWindowInstructionValue_Case1134_R90491(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Splits by series: series 1 and 18 go to R90496, all others to R90498. The guards are
    ''' complements, so exactly one branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90491(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowInstructionValue_Case1134_R90498(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowInstructionValue_Case1134_R90496(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Chooses a sub-rule by glazing method: 90497 for double or laminated sealed units, then 90499
    ''' for triple sealed units. Each check first sets its own rule ID on oRule, so the answer reads
    ''' are attributed to the rule being tested.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90498(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90497, 0, 0, 0, 0, 0)
        ' The glazing method answer is read a second time only if the first comparison fails,
        ' because OrElse short-circuits.
        If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Double - Sealed Unit" OrElse CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Laminated - Sealed Unit" Then
            rc = GetWindowInstructionValue_Case1134_R90497(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(90499, 0, 0, 0, 0, 0)
        ' Runs after the 90497 check, so if both sub-rules were to set rc, the 90499 result would
        ' be the one returned.
        If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.IV, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method"))) = "Triple - Sealed Unit" Then
            rc = GetWindowInstructionValue_Case1134_R90499(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function


End Class
