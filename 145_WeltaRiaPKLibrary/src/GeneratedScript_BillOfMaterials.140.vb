' Works out one bill-of-materials field value for a window assembly by running a fixed chain of
' rules against the answers carried in winProps. Each rule re-stamps the shared oRule with its own
' rule number and the 262 case, tests one or more answers, and on a match either assigns a literal
' code or looks the code up in a numbered attribute table. Every matching rule overwrites rc and
' writes a history entry, so the rules are not exclusive: the last match in source order decides
' the returned value. Reordering the blocks therefore changes results even when no condition
' changes.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' rc arrives ByVal and serves as both the default and the result: if no rule matches, the
    ''' caller's own rc comes back unchanged. retValue is not returned directly; each matching block
    ''' copies it into rc. Example: frame color "White (#141)", Inswing, exterior "Exterior painted
    ''' different colors", brickmould "No Paint", brickmould-or-fin "Nail Fin Only". Rule 45055 sets
    ''' W141, and 25193 fires because "No Paint" is not "Unanswered". Rule 61999 then sets W141
    ''' again. Rule 59002 finally overwrites everything with "No".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case262_R69322(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV262) As String
        ' retValue starts empty but is always reassigned inside a block before it reaches rc, so
        ' this initial value never leaks into the result.
        Dim retValue As String = String.Empty
        Dim lookupCriteria As String
        ' lookupCriteria is filled only by the lookup-table rules (25193, 25110, 52022, 25112) and
        ' is fully reassigned before each use.
        lookupCriteria = ""

        ' oRule is one object shared by every rule here, so it is re-stamped before each
        ' condition. Whatever state the previous SetMainProperties or SetLookupProperties call
        ' left would otherwise still be on it when CSRuleVariableValue receives it.
        oRule.SetMainProperties(45054, 0, 262, 0, 0, 0)
        ' The frame color answer is compared with the full literal, including the parenthesized
        ' number, so an answer that differs in any character falls through to the next rule.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Cream White (#137)") Then
            'Set BOM field with standard value
            retValue = "W137"
            ' A match here is only provisional: any later rule whose condition also holds replaces
            ' rc.
            rc = retValue
            ' Standard-value rules log the literal code they assigned as the last argument, while
            ' lookup rules below log the lookup name instead.
            AddHistoryLogEntryStandardValueRule(45054, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W137")
        End If

        ' The five frame-color rules (45054 through 76903) test the same answer against different
        ' literals, so at most one of them can match.
        oRule.SetMainProperties(45055, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "White (#141)") Then
            'Set BOM field with standard value
            retValue = "W141"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(45055, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W141")
        End If

        ' The textured finishes map to word codes rather than W-prefixed numbers; later paint or
        ' brickmould rules can still override them.
        oRule.SetMainProperties(76901, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Oak Adler Texture") Then
            'Set BOM field with standard value
            retValue = "OAK"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(76901, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "OAK")
        End If

        oRule.SetMainProperties(76902, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Cherry Mahogany Texture") Then
            'Set BOM field with standard value
            retValue = "CHERRY"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(76902, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "CHERRY")
        End If

        oRule.SetMainProperties(76903, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Fir Texture") Then
            'Set BOM field with standard value
            retValue = "FIR"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(76903, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "FIR")
        End If

        ' The rule has two branches that mirror each other by swing direction. Inswing checks the
        ' exterior paint answer and Outswing checks the interior one, and both require a
        ' brickmould answer other than "Unanswered". "No Paint" satisfies that test, so this rule
        ' also fires for unpainted brickmould, and 61999 or 62000 may then replace its result.
        oRule.SetMainProperties(25193, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Inswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Exterior Paint Color") _
            ) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) <> "Unanswered") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Outswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_InteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Interior Paint Color") _
            ) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) <> "Unanswered") Then
            ' The lookup properties are set on oRule before the criteria are read, so the
            ' following CSRuleVariableValue call sees them. The second number, 223, is the same
            ' table id passed to LookupAttribute below; keep the two in step when editing.
            oRule.SetLookupProperties(191, 223, "Paint Brickmould Color")
            ' The same brickmould answer is read again, but in the Choice section rather than
            ' Look. Its value becomes the key for the table lookup.
            lookupCriteria = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Choice, "Color / Finish", "Brickmould Paint Colors") _
            )
            ' The cast requires this instance to actually be a WeltaRia.VSAPKLibrary; DirectCast
            ' throws InvalidCastException if it is not. Only the first and fourth arguments vary
            ' across the lookup rules in this method.
            retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupCriteria, String.Empty, String.Empty, "223")
            ' Whatever LookupAttribute returns, including an empty result, replaces any
            ' frame-color code set above.
            rc = retValue
            ' The history entry is written whether or not the lookup found anything, and it
            ' records the lookup name rather than the returned value.
            AddHistoryLogEntryLookupTableRule(25193, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Brickmould Color")
        End If

        ' Placed after 25193 so that the unpainted-brickmould case with a white (#141) frame ends
        ' up with the plain W141 code instead of the table result. Both swing branches require
        ' frame color "White (#141)" and brickmould "No Paint".
        oRule.SetMainProperties(61999, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Inswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "White (#141)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Exterior Paint Color") _
            ) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) = "No Paint") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Outswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "White (#141)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_InteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Interior Paint Color") _
            ) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) = "No Paint") Then
            'Set BOM field with standard value
            retValue = "W141"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(61999, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W141")
        End If

        ' Same shape as 61999 but for the cream white (#137) frame. Since the frame color differs,
        ' at most one of 61999 and 62000 can match.
        oRule.SetMainProperties(62000, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Inswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Exterior Paint Color") _
            ) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) = "No Paint") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Outswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Look, "Color / Finish", "Frame Options Color") _
            ) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_InteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Interior Paint Color") _
            ) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_BrickmouldPaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_BrickmouldPaintColorsAnswer, RuleSections.Look, "Color / Finish", "Brickmould Paint Colors") _
            ) = "No Paint") Then
            'Set BOM field with standard value
            retValue = "W137"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(62000, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W137")
        End If

        ' Rules 25110 and 52022 each require a different swing value, so they cannot both match on
        ' a single pass. Either can still overwrite the brickmould and frame results above.
        oRule.SetMainProperties(25110, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Inswing") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Exterior Paint Color") _
            ) = "Exterior painted all same color") Then
            ' Table 166 here pairs with the "166" argument to LookupAttribute; the key comes from
            ' the exterior color answer, not the paint-mode answer tested above.
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            lookupCriteria = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Choice, "Color / Finish", "Exterior Color") _
            )
            ' The string table id must match the second SetLookupProperties argument for the log
            ' and the lookup to refer to the same table.
            retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupCriteria, String.Empty, String.Empty, "166")
            rc = retValue
            AddHistoryLogEntryLookupTableRule(25110, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Exterior Color")
        End If

        ' Outswing mirror of 25110: it checks the interior paint mode and keys the lookup on the
        ' interior color answer.
        oRule.SetMainProperties(52022, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SwingOrientationAnswer, RuleSections.Look, "Unit Type", "Swing Orientation") _
            ) = "Outswing") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_InteriorPaintColorAnswer, RuleSections.Look, "Color / Finish", "Interior Paint Color") _
            ) = "Interior painted all same color") Then
            ' Tables 89 and 88 are separate ids, so interior and single-color paint codes come
            ' from different tables even for the same color name.
            oRule.SetLookupProperties(69, 89, "Paint Interior Color")
            lookupCriteria = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_ColorFinish_InteriorColorAnswer, RuleSections.Choice, "Color / Finish", "Interior Color") _
            )
            retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupCriteria, String.Empty, String.Empty, "89")
            rc = retValue
            AddHistoryLogEntryLookupTableRule(52022, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Interior Color")
        End If

        ' This rule does not check swing direction, so when it matches it overrides 25110 or 52022
        ' regardless of swing.
        oRule.SetMainProperties(25112, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionVariable, winProps.QV10_ColorFinish_PaintAnswer, RuleSections.Look, "Color / Finish", "Paint") _
            ) = "Yes (Exterior and Interior Same)") Then
            ' The single paint color answer drives table 88 under the "Paint Color" name.
            oRule.SetLookupProperties(68, 88, "Paint Color")
            lookupCriteria = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Choice, "Color / Finish", "Paint Color") _
            )
            retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupCriteria, String.Empty, String.Empty, "88")
            rc = retValue
            AddHistoryLogEntryLookupTableRule(25112, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Color")
        End If

        ' The same answer is tested against three literals with OrElse. The tripled quote in VB
        ' yields one inch mark, so the answers must end with an inch character, for example 1 1/2
        ' followed by an inch mark. Being near the end, "PR" overrides every color or paint code
        ' set above.
        oRule.SetMainProperties(59001, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.Look, "Frame", "Brickmould or Nail Fin") _
            ) = "Wood Brickmould, 1 1/2""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.Look, "Frame", "Brickmould or Nail Fin") _
            ) = "Wood Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.Look, "Frame", "Brickmould or Nail Fin") _
            ) = "2"" Wood Brickmould") Then
            'Set BOM field with standard value
            retValue = "PR"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(59001, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "PR")
        End If

        ' "Nail Fin Only" and the three brickmould literals above are different values of the same
        ' answer, so 59001 and 59002 cannot both match. As the last rule, a match here always
        ' decides the result.
        oRule.SetMainProperties(59002, 0, 262, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.Look, "Frame", "Brickmould or Nail Fin") _
            ) = "Nail Fin Only") Then
            'Set BOM field with standard value
            retValue = "No"
            rc = retValue
            AddHistoryLogEntryStandardValueRule(59002, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueDetermined, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "No")
        End If

        ' rc holds the value from the last matching rule, or the caller's original rc if no rule
        ' matched; retValue's final state is not consulted.
        Return rc
    End Function

End Class
