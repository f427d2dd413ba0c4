' Builds the text value for instruction case 29 of a window's bill of materials by running a fixed
' series of rules, each of which may overwrite the result, so the last rule whose condition holds
' decides the value. One BOMRule is bound to the window, its parent wrapping and its grille app.
' It is reused for every rule, with its main properties reset before that rule's conditions are
' evaluated through CSRuleVariableValue. A matching rule either sets a literal code or looks up an
' attribute for a colour answer through DataAccess.LookupAttribute, and then writes a history log
' entry. After the main rules, bay/bow windows and windows whose base product type contains
' "Sliding" pass the current value through further rule-group functions whose results replace it.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns String.Empty when no rule matches and no rule group supplies a value. Rules run top
    ''' to bottom, and a later match replaces an earlier one. For example, with Paint = "No" and
    ''' Frame Options Color = "Cream White (#137)", WNWOK first sets "W141". WNWTN then replaces it
    ''' with "W137". If the interior frame material is "Wood Inside", WNPR later replaces either
    ''' code with "PR".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case29(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Only a matching rule or a rule group assigns this, so it starts empty and stays empty
        ' when nothing applies.
        Dim ReturnValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleAsm As AGrilleApp = Nothing
        ' The wrapping and grille app are attached to the rule so that each rule is evaluated
        ' against the window's full context, not just the window.
        oWrapping = oWindow.ParentWrapping
        oGrilleAsm = oWindow.Grilleapp
        ' A single rule object is shared by all the rules below. Each rule must call
        ' SetMainProperties before its conditions are evaluated, or the evaluation and its logging
        ' would carry the previous rule's id.
        Dim oBOMRule As New BOMRule()
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleAsm

        ' Declare local variables
        Dim ReturnCode As String = String.Empty
        ' Holds the colour answer that a lookup rule uses as its key for
        ' DataAccess.LookupAttribute.
        Dim sColor As String = ""
        Dim bAddInstr As Boolean

        'just for easy variable access
        Dim winProps As New WindowInfo_WNAIV29(oWindow)
        ' Get an attributes structure for lookup table data
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'WNWOK
        oBOMRule.SetMainProperties(10986, 0, 29, 0, 0, 0)
        ' Paint = "No" or "Exterior" qualifies on its own. "Interior" qualifies only for interior
        ' product types that also have an outswing main window. Each branch builds a new
        ' RuleVariable and asks CSRuleVariableValue again instead of reusing an earlier answer.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No")
        If Not bAddInstr Then bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior")
        If Not bAddInstr Then
            bAddInstr = (winProps.iPType = ProductTypes.Interior AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior")
            If bAddInstr Then
                ' The custom condition is computed the first time any rule needs it, and the flag
                ' is then cleared so that every later rule reuses the cached result. Without the
                ' reset, the condition would be recomputed for each rule that reaches this point.
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bAddInstr = winProps.CF_HasOutswingMainWindow
            End If
        End If
        ' A standard-value rule: the literal code becomes the result and is also logged as the
        ' entry's text.
        If bAddInstr Then
            ReturnCode = "W141"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(10986, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "W141")
        End If

        'WNWTN
        oBOMRule.SetMainProperties(43350, 0, 29, 0, 0, 0)
        ' Same paint cases as WNWOK, but also requires Frame Options Color = "Cream White (#137)".
        ' Because it runs afterwards, its "W137" replaces the "W141" whenever both rules match.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No")
        If Not bAddInstr Then bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior")
        If Not bAddInstr Then
            bAddInstr = (winProps.iPType = ProductTypes.Interior AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior")
            If bAddInstr Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bAddInstr = winProps.CF_HasOutswingMainWindow
            End If
        End If
        If bAddInstr Then
            ReturnCode = "W137"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(43350, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "W137")
        End If

        'WN1000
        oBOMRule.SetMainProperties(10987, 0, 29, 0, 0, 0)
        ' WN1000 applies only when exterior and interior are painted the same colour. The code
        ' then comes from a lookup table instead of a literal.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        If [bAddInstr] Then
            ' The lookup properties must be set before the Lookup-section variable is evaluated.
            ' The second argument, 88, is the same attribute key that is passed to
            ' LookupAttribute, and the name is the one logged in the history entry.
            oBOMRule.SetLookupProperties(68, 88, "Paint Color")
            sColor = CSRuleVariableValue(oBOMRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
            ' The Paint Color answer is looked up under attribute "88", and the lookup result
            ' replaces any code set by the rules above.
            ReturnCode = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "88")
            ReturnValue = ReturnCode
            AddHistoryLogEntryLookupTableRule(10987, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Color")
        End If

        'WN1004
        oBOMRule.SetMainProperties(10991, 0, 29, 0, 0, 0)
        ' For Paint = "Interior" with the interior painted all one colour, the outswing check is
        ' inverted compared with WNWOK. This rule applies only when the window has no outswing
        ' main window.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color")
        If bAddInstr Then
            If winProps.CFNotSet_HasOutswingMainWindow Then
                winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasOutswingMainWindow = False
            End If
            bAddInstr = Not winProps.CF_HasOutswingMainWindow
        End If
        ' The second branch accepts "Yes (Exterior and Interior Different)" under the same
        ' interior-colour and no-outswing requirements. It shares the cached outswing result with
        ' the first branch.
        If Not bAddInstr Then
            bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color")
            If bAddInstr Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bAddInstr = Not winProps.CF_HasOutswingMainWindow
            End If
        End If
        ' When either branch matches, the Interior Color answer is looked up under attribute "89".
        If [bAddInstr] Then
            oBOMRule.SetLookupProperties(69, 89, "Paint Interior Color")
            sColor = CSRuleVariableValue(oBOMRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
            ReturnCode = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "89")
            ReturnValue = ReturnCode
            AddHistoryLogEntryLookupTableRule(10991, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Interior Color")
        End If

        'WN1006
        oBOMRule.SetMainProperties(10993, 0, 29, 0, 0, 0)
        ' WN1006 covers an interior painted in different colours, for either "Yes (Exterior and
        ' Interior Different)" or "Interior". Unlike WN1004, it has no outswing check.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors")
        If Not bAddInstr Then
            bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors")
        End If
        ' The frame-specific paint colour answer is looked up under attribute "85".
        If [bAddInstr] Then
            oBOMRule.SetLookupProperties(65, 85, "Paint Interior Frame Color Code")
            sColor = CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Alphanumeric, winProps.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Lookup, "Color / Finish", "Interior Frame Paint Colors"))
            ReturnCode = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "85")
            ReturnValue = ReturnCode
            AddHistoryLogEntryLookupTableRule(10993, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Interior Frame Color Code")
        End If

        'WN1008
        oBOMRule.SetMainProperties(79840, 0, 29, 0, 0, 0)
        ' WN1008 needs an interior product type, an exterior painted all one colour, and an
        ' outswing main window. The Paint answer may be either "Yes (Exterior and Interior
        ' Different)" or "Exterior".
        bAddInstr = (winProps.iPType = ProductTypes.Interior AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV8_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV8_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color")
        If bAddInstr Then
            If winProps.CFNotSet_HasOutswingMainWindow Then
                winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasOutswingMainWindow = False
            End If
            bAddInstr = winProps.CF_HasOutswingMainWindow
        End If
        If Not bAddInstr Then
            bAddInstr = (winProps.iPType = ProductTypes.Interior AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV8_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV8_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color")
            If bAddInstr Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                bAddInstr = winProps.CF_HasOutswingMainWindow
            End If
        End If
        ' The Exterior Color answer is looked up under attribute "166".
        If [bAddInstr] Then
            oBOMRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            sColor = CSRuleVariableValue(oBOMRule, New RuleVariable("QV9_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV9_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
            ReturnCode = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "166")
            ReturnValue = ReturnCode
            AddHistoryLogEntryLookupTableRule(79840, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Exterior Color")
        End If

        'WNPR
        oBOMRule.SetMainProperties(26746, 0, 29, 0, 0, 0)
        ' This rule depends only on the interior frame material and not on any paint answer. A
        ' wood interior therefore replaces every paint code or lookup result set above with "PR".
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV11_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Alphanumeric, winProps.QV11_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")) = "Wood Inside")
        If bAddInstr Then
            ReturnCode = "PR"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(26746, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "PR")
        End If

        'W90008
        oBOMRule.SetMainProperties(76908, 0, 29, 0, 0, 0)
        ' A maple interior replaces the result with "MAPLE". It runs after WNPR, but the two tests
        ' compare the same answer against different texts.
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV11_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Alphanumeric, winProps.QV11_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")) = "Maple Interior")
        If bAddInstr Then
            ReturnCode = "MAPLE"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(76908, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "MAPLE")
        End If

        ' WNWOKG - WNWOK
        oBOMRule.SetMainProperties(62007, 0, 29, 0, 0, 0)
        ' The result is "W141" for White (#141) frame options when the interior is painted in
        ' different colours but the interior frame paint colour is "No Paint". The Paint answer
        ' may be either "Yes (Exterior and Interior Different)" or "Interior".
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Alphanumeric, winProps.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint")
        If Not bAddInstr Then bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Alphanumeric, winProps.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint")
        If [bAddInstr] Then
            ReturnCode = "W141"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(62007, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "W141")
        End If

        ' WNWOKH - WNWOK
        oBOMRule.SetMainProperties(62008, 0, 29, 0, 0, 0)
        ' The same conditions as the previous rule with Cream White (#137) give "W137". Both rules
        ' run after the frame-material rules, so a match here replaces "PR" or "MAPLE".
        bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Alphanumeric, winProps.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint")
        If Not bAddInstr Then bAddInstr = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Alphanumeric, winProps.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint")
        If [bAddInstr] Then
            ReturnCode = "W137"
            ReturnValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(62008, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "W137")
        End If

        ' Only BayBow has an extra rule group here, so all other product types skip straight to
        ' the sliding check.
        Select Case winProps.iPType
            Case ProductTypes.BayBow
                ReturnValue = GetWindowInstructionValue_Case29_R74419(AssemblyID, InstructionID, ReturnValue, oBOMRule, winProps, oAttributes)
        End Select

        ' The emptiness test keeps IndexOf from running on a missing base type. The match is a
        ' case-insensitive substring, so both "Sliding" and "double sliding" qualify. This check
        ' runs after the BayBow group, so a window matching both passes the bay/bow result into
        ' the sliding group.
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ReturnValue = GetWindowInstructionValue_Case29_R66795(AssemblyID, InstructionID, ReturnValue, oBOMRule, winProps, oAttributes)
        End If
        ' The returned value comes from the last matching rule or rule group, or is empty if none
        ' matched.
        Return ReturnValue

    End Function

#Region "Windows Rule Groups"

    ' *** Group W141A Begin *** 
    ' This group executes all rules for process paintcolor
    Private Function GetWindowInstructionValue_Case29_R74419(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV29, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Declare local variables
        Dim LookupKey As String = String.Empty
        ' Takes the value reached so far as rc and returns it unchanged when neither rule matches.
        ' It reuses the caller's rule object and window info, so it must be called after the main
        ' rules and not in parallel with them.
        Dim sColor As String = ""
        'WN1004
        oRule.SetMainProperties(74417, 0, 29, 0, 0, 0)
        Dim bAddInstr As Boolean
        ' Accepts Paint = "Interior" or "Yes (Exterior and Interior Different)". Unlike WN1004 in
        ' the main method, it does not check the Interior Paint Color answer or the outswing
        ' condition.
        bAddInstr = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior")
        If Not bAddInstr Then bAddInstr = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
        ' The Interior Color answer is looked up under attribute "89", replacing whatever rc held,
        ' for example a "W141" set by the main rules.
        If [bAddInstr] Then
            oRule.SetLookupProperties(69, 89, "Paint Interior Color")
            sColor = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
            LookupKey = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "89")
            rc = LookupKey
            AddHistoryLogEntryLookupTableRule(74417, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Interior Color")
        End If

        'WM RO2
        oRule.SetMainProperties(53210, 0, 29, 0, 0, 0)
        ' This is the same-colour lookup from WN1000, logged under rule id 53210. It runs after
        ' the interior-colour rule, so a match here would replace that rule's result.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alphanumeric, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sColor = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Alphanumeric, winProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
            LookupKey = DataAccess.LookupAttribute(sColor, String.Empty, String.Empty, "88")
            rc = LookupKey
            AddHistoryLogEntryLookupTableRule(53210, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Text, "Paint Color")
        End If
        ' If neither rule matched, the caller's incoming value comes back as it was. For example,
        ' "PR" from a wood interior survives for a bay/bow window whose Paint answer is "No".
        Return rc
    End Function

#End Region

End Class
