' Works out the bill-of-materials value for instruction case 30 of a window by running a fixed
' sequence of rules against the window's question answers. Each rule re-identifies the shared
' CurrentRule with SetMainProperties, tests its conditions through CSRuleVariableValue, and on a
' match overwrites the running result and logs a history entry with the OverRide action. Because
' every match replaces the value, the last matching rule in the sequence decides the result.
' Custom conditions are computed at most once and cached on the WindowInfo object through its
' CFNotSet flags. Sash products and sliding base types then hand the accumulated value to two
' helper methods whose return replaces it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns String.Empty when no rule matches and neither helper changes the value. AssemblyID
    ''' and InstructionID are used only in the history entries, the lookup attributes and the helper
    ''' calls; they never enter a condition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case30(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
           ByVal InstructionID As Integer) As String

        ' Running result for the whole method. Every matching rule assigns it outright rather than
        ' combining, so rule order below is significant.
        Dim LocalReturnValue As String = String.Empty
        Dim LocalSourceWindow As AWindow = SourceWindow
        Dim ParentWrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        ' Parent wrapping and grille app are read once from the window and attached to the single
        ' rule object, which every condition check below receives.
        ParentWrapping = LocalSourceWindow.ParentWrapping
        GrilleApp = LocalSourceWindow.Grilleapp

        ' One BOMRule is reused for all rules. Each block calls SetMainProperties with its own
        ' rule number before evaluating its conditions, so a new rule added here must do the same
        ' first.
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = LocalSourceWindow
        CurrentRule.Wrapping = ParentWrapping
        CurrentRule.GrilleApp = GrilleApp
        ' Holds the answer read in a rule's Lookup section, which is then used as the key for
        ' DataAccess.LookupAttribute.
        Dim QuestionValue As String
        Dim ReturnValue As String = String.Empty
        QuestionValue = ""
        ' Match flag reused by every rule. Each rule starts by assigning it, so a result from an
        ' earlier rule never carries over, except within the "If Not FoundQuestion" alternatives
        ' of one rule.
        Dim FoundQuestion As Boolean
        ' Built once per call and shared by all rules: it supplies each question's answer to
        ' CSRuleVariableValue and keeps the cached custom-condition results.
        Dim WindowInfo As New WindowInfo_WNAIV30(LocalSourceWindow)
        ' Passed to CustomCondition, to the display-name getter and to both helper methods at the
        ' end.
        Dim LookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '######Formulate Rules
        CurrentRule.SetMainProperties(7374, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No")
        ' The second alternative is only evaluated when the first failed, giving an OR of the two
        ' Paint answers.
        If Not FoundQuestion Then FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior")
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "W141"
            LocalReturnValue = ReturnValue
            ' The history entry records the rule number, the value set and the OverRide action, so
            ' the log shows which rule produced each replacement.
            AddHistoryLogEntryStandardValueRule(7374, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "W141")
        End If 'FoundQuestion
        ' Rules 76904, 76905 and 76906 share the Mastergrain Frame test and differ only in the
        ' frame options colour. An answer can equal only one of the three strings, so at most one
        ' of these rules sets a value.
        CurrentRule.SetMainProperties(76904, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_MastergrainFrameAnswer", RuleVariableTypes.Question, WindowInfo.QV4_UnitType_MastergrainFrameAnswer, RuleSections.Condition, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        ' AndAlso short-circuits, so the colour answer is only read when the unit type already
        ' matched.
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Oak Adler Texture"
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "OAK"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(76904, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "OAK")
        End If 'FoundQuestion
        CurrentRule.SetMainProperties(76905, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_MastergrainFrameAnswer", RuleVariableTypes.Question, WindowInfo.QV4_UnitType_MastergrainFrameAnswer, RuleSections.Condition, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cherry Mahogany Texture"
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "CHERRY"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(76905, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "CHERRY")
        End If 'FoundQuestion
        CurrentRule.SetMainProperties(76906, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_MastergrainFrameAnswer", RuleVariableTypes.Question, WindowInfo.QV4_UnitType_MastergrainFrameAnswer, RuleSections.Condition, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Fir Texture"
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "FIR"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(76906, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "FIR")
        End If 'FoundQuestion
        ' Rule 42934: Cream White (#137) with Paint "No" or "Interior" gives W137. For example,
        ' Paint = "Interior" with that colour first gets W141 from rule 7374, then this rule
        ' replaces it with W137.
        CurrentRule.SetMainProperties(42934, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No"
        ' The alternative repeats the colour test and differs only in the Paint answer it accepts.
        If Not FoundQuestion Then
            FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)")
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior"
        End If
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "W137"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(42934, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "W137")
        End If 'FoundQuestion
        ' Rule 73625: only for Window products whose exterior frame material is "Aluminum Capped
        ' Outside", then further gated by a custom condition.
        CurrentRule.SetMainProperties(73625, 0, 30, 0, 0, 0)
        ' The product-type test comes first, so for any other product type the exterior material
        ' answer is never read.
        FoundQuestion = WindowInfo.iPType = ProductTypes.Window AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV7_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, WindowInfo.QV7_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside"
        If FoundQuestion Then
            ' A true CFNotSet flag means the custom condition has not been computed yet. It is
            ' evaluated once, stored in the CF field, and the flag is cleared so later reads of
            ' this WindowInfo reuse the stored result.
            If WindowInfo.CFNotSet_isQuestVisibleBaseColorExteriorAluminumBaseColor Then
                WindowInfo.CF_isQuestVisibleBaseColorExteriorAluminumBaseColor = CustomCondition("isQuestVisibleBaseColor|ExteriorAluminumBaseColor", New CustomBOMValueConditionParam(LookupAttributes))
                WindowInfo.CFNotSet_isQuestVisibleBaseColorExteriorAluminumBaseColor = False
            End If
            FoundQuestion = WindowInfo.CF_isQuestVisibleBaseColorExteriorAluminumBaseColor
        End If
        If FoundQuestion Then 'Formulating Query Rule
            ' Unlike the fixed-code rules, the value here is the display name of the current
            ' answer to the "Exterior Aluminum Base Color" question in the "Base Color" group.
            ReturnValue = GetWindowQuestionCurrentAnswerDisplayName(LookupAttributes, "Base Color", "Exterior Aluminum Base Color")
            LocalReturnValue = ReturnValue
            ' Logged as a virtual function rule with the function name and its two arguments, so
            ' the history shows how the value was derived rather than a literal.
            AddHistoryLogEntryVirtualFunctionRule(73625, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "Get Question Current Answer Display Name (Window)", {"Base Color", "Exterior Aluminum Base Color"})
        End If 'FoundQuestion
        ' Rule 10934: Paint "Yes (Exterior and Interior Same)" takes its value from a lookup table
        ' keyed by the Paint Color answer.
        CurrentRule.SetMainProperties(10934, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        If FoundQuestion Then 'Formulating Query Rule
            ' The lookup properties are set before the answer is read in the Lookup section. The
            ' "88" passed to LookupAttribute matches the second number here, so change both
            ' together.
            CurrentRule.SetLookupProperties(68, 88, "Paint Color")
            QuestionValue = CSRuleVariableValue(CurrentRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV8_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
            ' Me is cast to VSAPKLibrary to reach DataAccess. Whatever LookupAttribute returns
            ' replaces the earlier value, with no check on it.
            ReturnValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(QuestionValue, String.Empty, String.Empty, "88")
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryLookupTableRule(10934, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "Paint Color")
        End If 'FoundQuestion
        ' Rule 10938: the exterior is painted one colour, reached either through Paint "Exterior"
        ' or through Paint "Yes (Exterior and Interior Different)". In both cases the value is
        ' looked up from the Exterior Color answer.
        CurrentRule.SetMainProperties(10938, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color"
        If Not FoundQuestion Then
            FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color"
        End If
        If FoundQuestion Then 'Formulating Query Rule
            ' The table number "166" used in LookupAttribute matches the second argument here.
            CurrentRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            QuestionValue = CSRuleVariableValue(CurrentRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, WindowInfo.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
            ReturnValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(QuestionValue, String.Empty, String.Empty, "166")
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryLookupTableRule(10938, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "Paint Exterior Color")
        End If 'FoundQuestion
        ' Rule 10940: the same two Paint answers, but with "Exterior painted different colors".
        ' The value is looked up from the Exterior Frame Paint Colors answer in table "81".
        CurrentRule.SetMainProperties(10940, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        If Not FoundQuestion Then
            FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior")
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        End If
        If FoundQuestion Then 'Formulating Query Rule
            CurrentRule.SetLookupProperties(61, 81, "Paint Exterior Frame Color Code")
            QuestionValue = CSRuleVariableValue(CurrentRule, New RuleVariable("QV11_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Question, WindowInfo.QV11_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Frame Paint Colors"))
            ReturnValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(QuestionValue, String.Empty, String.Empty, "81")
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryLookupTableRule(10940, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "Paint Exterior Frame Color Code")
        End If 'FoundQuestion
        ' Rule 26743: a Wood exterior frame gives PR whatever colour rule matched earlier. For
        ' example, Wood with Paint "Yes (Exterior and Interior Same)" first gets the lookup from
        ' rule 10934, and this rule then replaces it with PR.
        CurrentRule.SetMainProperties(26743, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV7_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, WindowInfo.QV7_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Wood")
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "PR"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(26743, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "PR")
        End If 'FoundQuestion
        ' Rule 62005: White (#141) with exterior painted different colours and Exterior Frame
        ' Paint Colors "No Paint" gives W141. Because it runs after rule 10940, it replaces that
        ' rule's lookup result in exactly this "No Paint" case.
        CurrentRule.SetMainProperties(62005, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV11_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Question, WindowInfo.QV11_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint"
        ' The alternative differs from the first branch only in accepting Paint "Exterior" instead
        ' of "Yes (Exterior and Interior Different)".
        If Not FoundQuestion Then
            FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)")
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior"
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV11_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Question, WindowInfo.QV11_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint"
        End If
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "W141"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(62005, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "W141")
        End If 'FoundQuestion
        ' Rule 62006 mirrors 62005 for Cream White (#137) and gives W137. The two colours exclude
        ' each other, so at most one of the pair matches.
        CurrentRule.SetMainProperties(62006, 0, 30, 0, 0, 0)
        FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)")
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV11_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Question, WindowInfo.QV11_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint"
        If Not FoundQuestion Then
            FoundQuestion = (CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, WindowInfo.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)")
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior"
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV11_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Question, WindowInfo.QV11_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint"
        End If
        If FoundQuestion Then 'Formulating Query Rule
            ReturnValue = "W137"
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryStandardValueRule(62006, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "W137")
        End If 'FoundQuestion
        ' Rule 79839: a Window product with Paint "Yes (Exterior and Interior Different)" or
        ' "Interior", interior painted all one colour, and the HasOutswingMainWindow custom
        ' condition true. The value is looked up from the Interior Color answer in table "89".
        CurrentRule.SetMainProperties(79839, 0, 30, 0, 0, 0)
        FoundQuestion = WindowInfo.iPType = ProductTypes.Window AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV12_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV12_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color"
        If FoundQuestion Then
            ' This uses the same caching as rule 73625. Whichever alternative reaches this point
            ' first computes the condition; any later check reuses the stored result instead of
            ' calling CustomCondition again.
            If WindowInfo.CFNotSet_HasOutswingMainWindow Then
                WindowInfo.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(LookupAttributes))
                WindowInfo.CFNotSet_HasOutswingMainWindow = False
            End If
            FoundQuestion = WindowInfo.CF_HasOutswingMainWindow
        End If
        If Not FoundQuestion Then
            ' This second alternative resets the flag by assignment. A failure of the custom
            ' condition in the first alternative does not block it, although its cached result is
            ' reused.
            FoundQuestion = WindowInfo.iPType = ProductTypes.Window AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior"
            FoundQuestion = FoundQuestion AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV12_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, WindowInfo.QV12_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color"
            If FoundQuestion Then
                If WindowInfo.CFNotSet_HasOutswingMainWindow Then
                    WindowInfo.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(LookupAttributes))
                    WindowInfo.CFNotSet_HasOutswingMainWindow = False
                End If
                FoundQuestion = WindowInfo.CF_HasOutswingMainWindow
            End If
        End If
        If FoundQuestion Then 'Formulating Query Rule
            CurrentRule.SetLookupProperties(69, 89, "Paint Interior Color")
            QuestionValue = CSRuleVariableValue(CurrentRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, WindowInfo.QV13_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
            ReturnValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(QuestionValue, String.Empty, String.Empty, "89")
            LocalReturnValue = ReturnValue
            AddHistoryLogEntryLookupTableRule(79839, LocalReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OverRide, BomHistoryTargets.Part, "Paint Interior Color")
        End If 'FoundQuestion

        ' After all the rules, sash products pass the current value, the shared rule object,
        ' WindowInfo and the lookup attributes to a helper, and its return becomes the result.
        FoundQuestion = (WindowInfo.iPType = ProductTypes.Sash)
        If FoundQuestion Then
            LocalReturnValue = GetWindowInstructionValue_Case30_R74415(AssemblyID, InstructionID, LocalReturnValue, CurrentRule, WindowInfo, LookupAttributes)
        End If

        ' The empty check runs before IndexOf, so a null base type never reaches it. The match
        ' ignores case and position: a base type such as "Horizontal sliding" qualifies.
        FoundQuestion = Not String.IsNullOrEmpty(WindowInfo.sBasePType) AndAlso WindowInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If FoundQuestion Then
            ' This runs after the sash helper, so a sash with a sliding base type passes through
            ' both, and the sliding helper has the final say.
            LocalReturnValue = GetWindowInstructionValue_Case30_R66797(AssemblyID, InstructionID, LocalReturnValue, CurrentRule, WindowInfo, LookupAttributes)
        End If

        ' The result is String.Empty only when no rule matched and no helper supplied a value.
        Return LocalReturnValue
    End Function

End Class
