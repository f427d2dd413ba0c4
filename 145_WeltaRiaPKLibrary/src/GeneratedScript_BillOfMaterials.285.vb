' Builds bill-of-materials instruction values for a window, with one function per instruction
' case. Each case wraps the window, its parent wrapping and its grille app in one BOMRule. It then
' runs a fixed sequence of rule conditions against that rule. A matching rule either replaces the
' running result rc or appends text to it, and each match writes a history entry tagged with the
' same rule ID just set on the BOMRule. Case 799 splits its rules into helper functions that take
' rc and return the updated value, so their call order decides which text survives.
Imports WeltaRia
Imports WeltaRia.BOM

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Function GetWindowInstructionValue_Case33(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oBOMRule As BOMRule
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' One BOMRule is shared by every condition in this function. SetMainProperties restamps it
        ' before each check, and its first argument is the rule ID that the matching history entry
        ' also uses.
        oBOMRule = New BOMRule()
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim tResult As String = String.Empty
        ' Holds the question answers read by the conditions below, plus cached custom-condition
        ' results. It is created fresh on each call, so nothing is reused between calls.
        Dim winProps As New WindowInfo_WNAIV33(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' Unconditional rule 1637, logged as a virtual function rule. It gives rc its starting
        ' value, which is what the function returns if no later rule matches.
        If True Then
            tResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Steel Slab Style")
            rc = tResult
            AddHistoryLogEntryVirtualFunctionRule(1637, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Get Question Current Answer Display Name (Window)", New String() {"Door Panel", "Steel Slab Style"})
        End If

        oBOMRule.SetMainProperties(73603, 0, 33, 0, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "3-Panel XE Slab" Then
            tResult = "3 PANEL EQUAL XE"
            rc = tResult
            AddHistoryLogEntryStandardValueRule(73603, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "3 PANEL EQUAL XE")
        End If

        oBOMRule.SetMainProperties(8166, 0, 33, 0, 0, 0)
        ' OrElse evaluates the second lookup only when the answer is not "Executive Panel". Either
        ' value replaces rc with "Flush".
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "Executive Panel" OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "Dynastie Moulding Pattern" Then
            tResult = "Flush"
            rc = tResult
            AddHistoryLogEntryStandardValueRule(8166, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Flush")
        End If

        ' Every sidelite rule below is gated on ID 21 being in ShortDescriptionIDList. When it is
        ' present, the sidelite style display name replaces all door-panel results so far.
        If ShortDescriptionIDList.Contains(21) Then
            tResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Steel Sidelite Style")
            rc = tResult
            AddHistoryLogEntryVirtualFunctionRule(46560, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Get Question Current Answer Display Name (Window)", New String() {"Sidelite Panel", "Steel Sidelite Style"})
        End If

        oBOMRule.SetMainProperties(73604, 0, 33, 0, 0, 0)
        ' AndAlso short-circuits, so the sidelite answer is not looked up at all when 21 is
        ' absent.
        If ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "3-Panel XE Slab" Then
            tResult = "3 PANEL EQUAL XE"
            rc = tResult
            AddHistoryLogEntryStandardValueRule(73604, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "3 PANEL EQUAL XE")
        End If

        oBOMRule.SetMainProperties(46561, 0, 33, 0, 0, 0)
        ' In Visual Basic, AndAlso binds tighter than OrElse, so this reads as (21 present and
        ' "Executive Panel") or (21 present and "Dynastie Moulding Pattern"). Both branches
        ' therefore still require 21.
        If ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "Executive Panel" OrElse ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "Dynastie Moulding Pattern" Then
            tResult = "Flush"
            rc = tResult
            AddHistoryLogEntryStandardValueRule(46561, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Flush")
        End If

        oBOMRule.SetMainProperties(49771, 0, 33, 0, 0, 0)
        ' The condition holds only when all of these are true: the product type is esp; the
        ' sidelite answer is non-empty; it contains "-Panel" (ignoring case); it does not end with
        ' "Slab"; and it is not exactly "1-Panel 48 XE". Example: "3-Panel XE Slab" fails because
        ' it ends with Slab, and "1-Panel 48 XE" fails by exact match. Any other non-empty answer
        ' containing "-Panel" and not ending in "Slab" passes.
        If winProps.iPType = ProductTypes.esp AndAlso Not (Not String.IsNullOrEmpty(CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style"))) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")).EndsWith("Slab", StringComparison.InvariantCultureIgnoreCase)) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) <> "1-Panel 48 XE" AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style"))) AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")).IndexOf("-Panel", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' The custom condition runs lazily and only the first time it is needed on this
            ' winProps. The CFNotSet flag is cleared afterwards, so later checks read the cached
            ' CF value.
            If winProps.CFNotSet_IsXEemboss Then
                winProps.CF_IsXEemboss = Me.CustomCondition("IsXEemboss", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsXEemboss = False
            End If
            If winProps.CF_IsXEemboss Then
                tResult = "PLUS"
                ' This appends rather than replaces, with no separator in rc itself, so a prior
                ' value "X" becomes "XPLUS". The history entry records AppendWithDelimiter.
                rc = rc & tResult
                AddHistoryLogEntryStandardValueRule(49771, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendWithDelimiter, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "PLUS")
            End If
        End If

        ' This rule carries 52 in its second property, matching the AssemblyID = 52 test below, so
        ' it can fire only for that assembly.
        oBOMRule.SetMainProperties(54531, 52, 33, 0, 0, 0)
        If AssemblyID = 52 AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            tResult = "S-FRAME"
            rc = tResult
            AddHistoryLogEntryStandardValueRule(54531, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "S-FRAME")
        End If

        oBOMRule.SetMainProperties(60501, 0, 33, 0, 0, 0)
        ' For fiberglass slabs this replaces every steel-based result above, including any
        ' appended "PLUS", with the fiberglass door-panel style display name.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            tResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Fiberglass Slab Style")
            rc = tResult
            AddHistoryLogEntryVirtualFunctionRule(60501, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Get Question Current Answer Display Name (Window)", New String() {"Door Panel", "Fiberglass Slab Style"})
        End If

        oBOMRule.SetMainProperties(60502, 0, 33, 0, 0, 0)
        If winProps.iPType = ProductTypes.esp AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            tResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Fiberglass Sidelite Style")
            rc = tResult
            AddHistoryLogEntryVirtualFunctionRule(60502, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Get Question Current Answer Display Name (Window)", New String() {"Sidelite Panel", "Fiberglass Sidelite Style"})
        End If

        ' rc holds the value from the last overwriting rule that matched, plus any suffix appended
        ' after it.
        Return rc
    End Function

    ''' <summary>
    ''' Single unconditional rule 26735. It returns the window's "Panel Width" dimension value as
    ''' text, logged as a virtual function rule. The BOMRule is set up the same way as in the other
    ''' cases.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case424(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oBOMRule As BOMRule
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oBOMRule = New BOMRule()
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim tResult As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        If True Then
            tResult = GetWindowDimensionValue(oAttributes, "Panel Width")
            rc = tResult
            AddHistoryLogEntryVirtualFunctionRule(26735, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "Get Dimension Value (Window)", New String() {"Panel Width"})
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Dispatches by series ID to helper functions, passing rc through each one so that later
    ''' helpers see, and may replace or extend, earlier output. All helpers share the same BOMRule,
    ''' winProps and attributes, and each restamps the rule before its own checks.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oBOMRule As BOMRule
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oBOMRule = New BOMRule()
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV799(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowInstructionValue_Case799_R67998(AssemblyID, InstructionID, rc, oBOMRule, winProps, oAttributes)
        End If

        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowInstructionValue_Case799_R67991(AssemblyID, InstructionID, rc, oBOMRule, winProps, oAttributes)
        End If

        ' Passes when the main glass type is "LowE-PLUS" or "Prime LowE", or when either the
        ' exterior or the interior panel glass type is "LowE-PLUS". OrElse stops at the first true
        ' lookup.
        oBOMRule.SetMainProperties(86271, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            rc = GetWindowInstructionValue_Case799_R86271(AssemblyID, InstructionID, rc, oBOMRule, winProps, oAttributes)
        End If

        ' Runs after every other branch, so R89727 receives whatever rc the series and LowE
        ' helpers produced.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rc = GetWindowInstructionValue_Case799_R89727(AssemblyID, InstructionID, rc, oBOMRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies the glass rules for series other than 1 and 18 in a fixed order. Each matching rule
    ''' replaces rc with a sub-helper's result, except rule 80044, which appends. The rc parameter
    ''' comes from the caller and is the value returned when nothing matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R67998(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tResult As String = String.Empty

        oRule.SetMainProperties(90160, 0, 0, 0, 0, 0)
        ' Parses as (glass type is none of Grey, Bronze, "Grey, Low-E/Argon", "Bronze,
        ' Low-E/Argon" or "V-Groove, Low-E/Argon") or (Triple sealed unit and Prime LowE).
        ' Example: "Clear" or an empty answer passes, while "Bronze" fails and falls through to
        ' rule 90167.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Grey" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Bronze" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Grey, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Bronze, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "V-Groove, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            tResult = GetWindowInstructionValue_Case799_R90160(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            rc = tResult
        End If

        oRule.SetMainProperties(90366, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Double - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            tResult = GetWindowInstructionValue_Case799_R90366(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            rc = tResult
        End If

        oRule.SetMainProperties(68010, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon" Then
            tResult = GetWindowInstructionValue_Case799_R68010(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            rc = tResult
        End If

        oRule.SetMainProperties(90167, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey, Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze, Low-E/Argon" Then
            tResult = GetWindowInstructionValue_Case799_R90167(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            rc = tResult
        End If

        oRule.SetMainProperties(80044, 0, 799, 0, 0, 0)
        ' Appended after the glass rules above, so a laminated unit keeps their text and gains the
        ' "-LAMINATED" suffix, with no separator added in rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
            tResult = "-LAMINATED"
            rc = rc & tResult
            AddHistoryLogEntryStandardValueRule(80044, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendWithDelimiter, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "-LAMINATED")
        End If

        oRule.SetMainProperties(84889, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" Then
            ' Uses the same lazy caching as in Case33. The custom condition is evaluated at most
            ' once per winProps, and only when the internal-options answer is "Yes".
            If winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|GlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing = False
            End If
            ' Both the "Yes" answer and the cached custom condition must hold before R84889 can
            ' replace rc. When either is false, rc passes through unchanged.
            If winProps.CF_isQuestVisibleGlassGlassPurchasing Then
                tResult = GetWindowInstructionValue_Case799_R84889(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
                rc = tResult
            End If
        End If

        Return rc
    End Function

    Private Function GetWindowInstructionValue_Case799_R90160(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tResult As String = String.Empty

        If True Then
            tResult = Me.CustomBOMValue("InstTableLookup496(634,635,774)", New CustomBOMValueParam(oAttributes))
            ' Assignment rather than concatenation, so the rc passed in by the caller is discarded
            ' here.
            rc = tResult
            AddHistoryLogEntryCustomFunctionRule(90161, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "InstTableLookup496(634,635,774)")
            tResult = Me.CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            ' &= joins directly onto the lookup result. The AppendWithDelimiter action affects
            ' only the history entry, not this string.
            rc &= tResult
            AddHistoryLogEntryCustomFunctionRule(67986, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendWithDelimiter, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "GETCURRENTAINST774")
        End If

        oRule.SetMainProperties(89993, 0, 799, 0, 0, 0)
        ' Matches "Clear", "Low-E/Argon", "LowE-PLUS" or "Prime LowE". This rule is stamped with
        ' 799 in its third property, unlike the 0 used by the caller's rules.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Clear" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Low-E/Argon" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            tResult = "MGLSCL"
            rc &= tResult
            AddHistoryLogEntryStandardValueRule(89993, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendWithDelimiter, NonCS_BillOfMaterials.BomHistoryTargets.BOMStandardValue, "MGLSCL")
        End If

        ' Returns the combined value to R67998, which then stores it as rc before later rules run.
        Return rc
    End Function

End Class
