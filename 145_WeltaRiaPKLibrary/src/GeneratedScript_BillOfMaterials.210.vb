' Resolves window instruction values for bill-of-materials generation by running a fixed sequence
' of business rules against the answers held in a window property object. Each rule first calls
' SetMainProperties on a shared BOMRule with its rule number and tests answer strings through
' CSRuleVariableValue. When a condition holds, the rule writes either a literal value or a
' DataAccess.LookupAttribute result, then logs a history entry under the same rule number. Rules
' run top to bottom with no early exit, so a later match overwrites an earlier value and every
' match leaves its own history entry.
Option Strict Off
Option Explicit On
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WindowInstruction Business Rules "

    ''' <summary>
    ''' Evaluates rules 61931, 61933 and 61934 for instruction 34 and returns the value set by the
    ''' last one that matched. The caller supplies oRule and winProps already built. rc is ByVal, so
    ''' assignments here change only the local copy, and when no rule matches the caller gets back
    ''' exactly the rc it passed in. oRule is reconfigured by every rule, so after the call its last
    ''' SetMainProperties call used 61934.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case34_R61932(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV34) As String
        Dim windowAttributeValue As String = String.Empty
        ' Holds the answer string that serves as the lookup key for LookupAttribute, not a table
        ' name in any checked sense.
        Dim WorkTable As String = ""

        'Paint = No, All Items get No Paint
        oRule.SetMainProperties(61931, 0, 34, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so the two AndAlso groups each already require glass
        ' moulding "No Paint". The whole test therefore reduces to glass moulding "No Paint", or
        ' Paint "No", or Paint "Exterior". For example, Paint "Exterior" yields "NONE" whatever
        ' the other answers are.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer", RuleVariableTypes.Alpha, winProps.QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer, RuleSections.Condition, "Color / Finish", "Interior Glass Moulding Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer", RuleVariableTypes.Alpha, winProps.QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer, RuleSections.Condition, "Color / Finish", "Interior Glass Moulding Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer", RuleVariableTypes.Alpha, winProps.QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer, RuleSections.Condition, "Color / Finish", "Interior Glass Moulding Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" Then
            windowAttributeValue = "NONE"
            rc = windowAttributeValue
            ' The history entry uses rule number 61931, the same number passed to
            ' SetMainProperties above, and records the value just assigned.
            AddHistoryLogEntryStandardValueRule(61931, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "NONE")
        End If
        'Stain- Interior Only and Staining mode = Factory Staining, Lookup Value 460, Stain Door Interior Color
        oRule.SetMainProperties(61933, 0, 34, 0, 0, 0)
        ' The two AndAlso groups both require "Factory Staining" and "Fiberglass", and they differ
        ' only in the stain answer, which must be "Stain Interior Only" or "Yes (Interior and
        ' Exterior different)". This rule can overwrite "NONE": glass moulding "No Paint" with
        ' factory-stained fiberglass "Stain Interior Only" ends with the lookup result and two
        ' history entries.
        If CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_StainAnswer", RuleVariableTypes.Alpha, winProps.QV25_ColorFinish_StainAnswer, RuleSections.Condition, "Color / Finish", "Stain")) = "Stain Interior Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_ColorFinish_StainingmodeAnswer", RuleVariableTypes.Alpha, winProps.QV26_ColorFinish_StainingmodeAnswer, RuleSections.Condition, "Color / Finish", "Staining mode")) = "Factory Staining" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_UnitType_SlabMaterialAnswer", RuleVariableTypes.Alpha, winProps.QV27_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV26_ColorFinish_StainingmodeAnswer", RuleVariableTypes.Alpha, winProps.QV26_ColorFinish_StainingmodeAnswer, RuleSections.Condition, "Color / Finish", "Staining mode")) = "Factory Staining" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_StainAnswer", RuleVariableTypes.Alpha, winProps.QV25_ColorFinish_StainAnswer, RuleSections.Condition, "Color / Finish", "Stain")) = "Yes (Interior and Exterior different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_UnitType_SlabMaterialAnswer", RuleVariableTypes.Alpha, winProps.QV27_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" Then
            ' Lookup properties are set only once the condition has passed. Their second argument,
            ' 460, is the same column key passed to LookupAttribute below.
            oRule.SetLookupProperties(395, 460, "Stain Door Interior Color")
            ' Reads the interior stain colour under RuleSections.Result rather than Condition,
            ' because here the answer is the lookup input, not something being tested.
            WorkTable = CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_InteriorStainColorAnswer", RuleVariableTypes.Alpha, winProps.QV28_ColorFinish_InteriorStainColorAnswer, RuleSections.Result, "Color / Finish", "Interior Stain Color"))
            windowAttributeValue = DataAccess.LookupAttribute(WorkTable, "", "", "460")
            rc = windowAttributeValue
            AddHistoryLogEntryLookupTableRule(61933, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "Stain Door Interior Color")
        End If
        'Staining mode = Factory Staining, Lookup Value 461, Stain Factory Colors
        oRule.SetMainProperties(61934, 0, 34, 0, 0, 0)
        ' The stain answer "Yes (Interior and Exterior)" differs from both strings accepted by
        ' rule 61933, so at most one of the two lookup rules can match for a given window. Either
        ' of them can still replace "NONE".
        If CSRuleVariableValue(oRule, New RuleVariable("QV27_UnitType_SlabMaterialAnswer", RuleVariableTypes.Alpha, winProps.QV27_UnitType_SlabMaterialAnswer, RuleSections.Condition, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_ColorFinish_StainingmodeAnswer", RuleVariableTypes.Alpha, winProps.QV26_ColorFinish_StainingmodeAnswer, RuleSections.Condition, "Color / Finish", "Staining mode")) = "Factory Staining" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_StainAnswer", RuleVariableTypes.Alpha, winProps.QV25_ColorFinish_StainAnswer, RuleSections.Condition, "Color / Finish", "Stain")) = "Yes (Interior and Exterior)" Then
            ' The value 461 matches the column key given to LookupAttribute two lines below, just
            ' as 460 does in the previous rule.
            oRule.SetLookupProperties(396, 461, "Stain Factory Colors")
            WorkTable = CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_FactoryStainColorAnswer", RuleVariableTypes.Alpha, winProps.QV29_ColorFinish_FactoryStainColorAnswer, RuleSections.Result, "Color / Finish", "Factory Stain Color"))
            windowAttributeValue = DataAccess.LookupAttribute(WorkTable, "", "", "461")
            rc = windowAttributeValue
            AddHistoryLogEntryLookupTableRule(61934, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "Stain Factory Colors")
        End If
        ' Returns the value of the last matching rule, or the caller's rc unchanged if none
        ' matched.
        Return rc
    End Function
    ''' <summary>
    ''' Evaluates the instruction 704 rules for one window and returns the value set by the last
    ''' matching rule, or String.Empty when none match. Unlike the instruction 34 routine, it builds
    ''' its own BOMRule and property object from SourceWindow.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case704(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim windowAttributeValue As String = String.Empty
        Dim currentWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        ' The parent wrapping and grille app are read from the window only so they can be attached
        ' to the rule below. Nothing else here uses them.
        wrap = currentWindow.ParentWrapping
        grille = currentWindow.Grilleapp

        Dim rule As New NonCS_BillOfMaterials.BOMRule
        rule.Window = currentWindow
        rule.Wrapping = wrap
        rule.GrilleApp = grille

        Dim WorkTable As String = String.Empty
        Dim WorkColumn As String = ""
        ' Every answer tested below comes from this object, which is built from the same window
        ' that is attached to the rule.
        Dim winProps As New WindowInfo_WNAIV704(currentWindow)

        'Paint = No OR Paint = Exterior, (Window, ColorandFinish, Frame Options Color) = "W141"
        rule.SetMainProperties(61395, 0, 704, 0, 0, 0)
        ' Rule 61395 gives the literal "W141" whenever Paint is "No" or "Exterior".
        If CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" Then
            WorkColumn = "W141"
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryStandardValueRule(61395, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "W141")
        End If

        'Frame Options Color = Cream White (#137) and Paint = No or Exterior, (Window, ColorandFinish, Frame Options Color) = "W141"
        rule.SetMainProperties(61396, 0, 704, 0, 0, 0)
        ' By precedence this reads (Cream White and Paint "No") or (Paint "Exterior" and Cream
        ' White). Any window matching here has already matched rule 61395, so the value stays
        ' "W141" and a second history entry is added.
        If CSRuleVariableValue(rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alpha, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alpha, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            WorkColumn = "W141"
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryStandardValueRule(61396, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "W141")
        End If

        'Paint- (Window, ColorandFinish, Paint Color)
        rule.SetMainProperties(61397, 0, 704, 0, 0, 0)
        ' The Paint answer "Yes (Exterior and Interior Same)" cannot coexist with "No" or
        ' "Exterior". The paint colour lookup therefore never competes with the two "W141" rules
        ' above.
        If CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Alpha, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' Column key 88 set here is the one passed to LookupAttribute two lines below.
            rule.SetLookupProperties(68, 88, "Paint Color")
            WorkTable = CSRuleVariableValue(rule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.Result, "Color / Finish", "Paint Color"))
            WorkColumn = DataAccess.LookupAttribute(WorkTable, "", "", "88")
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryLookupTableRule(61397, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "Paint Color")
        End If

        'Paint > Interior Paint Color- (Window, ColorandFinish, Interior Color)
        rule.SetMainProperties(61398, 0, 704, 0, 0, 0)
        ' The condition tests QV5, while the lookup key comes from QV6. This rule does not depend
        ' on the Paint answer, so it can overwrite any value set by rules 61395 to 61397.
        If CSRuleVariableValue(rule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" Then
            rule.SetLookupProperties(69, 89, "Paint Interior Color")
            WorkTable = CSRuleVariableValue(rule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Alpha, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Result, "Color / Finish", "Interior Color"))
            WorkColumn = DataAccess.LookupAttribute(WorkTable, "", "", "89")
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryLookupTableRule(61398, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "Paint Interior Color")
        End If

        'Paint- Interior Paint Color = Interior painted different colors, Paint Interior Kick Panel Color = (Window, ColorandFinish, Interior Kick Panel Color)
        rule.SetMainProperties(61399, 0, 704, 0, 0, 0)
        ' QV5 cannot equal both "Interior painted all same color" and "Interior painted different
        ' colors", so this rule and rule 61398 never both match.
        If CSRuleVariableValue(rule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
            ' Column key 456 matches the LookupAttribute call below.
            rule.SetLookupProperties(392, 456, "Paint Interior Kick Panel Color")
            WorkTable = CSRuleVariableValue(rule, New RuleVariable("QV7_ColorFinish_InteriorKickPanelColorAnswer", RuleVariableTypes.Alpha, winProps.QV7_ColorFinish_InteriorKickPanelColorAnswer, RuleSections.Result, "Color / Finish", "Interior Kick Panel Color"))
            WorkColumn = DataAccess.LookupAttribute(WorkTable, "", "", "456")
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryLookupTableRule(61399, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "Paint Interior Kick Panel Color")
        End If

        'Frame Options Color = White (#141) AND Exterior Kick Panel Color = No Paint AND Interior Paint Color = Interior painted different colors, (Window, ColorandFinish, Frame Options Color) = "W141"
        rule.SetMainProperties(62028, 0, 704, 0, 0, 0)
        ' Rule 62028 runs after the kick panel lookup and replaces it. Take Paint "Exterior", QV5
        ' "Interior painted different colors", frame "White (#141)" and exterior kick "No Paint".
        ' Rule 61395 sets "W141", rule 61399 sets the lookup result, and this rule sets "W141"
        ' again. Three history entries are logged.
        If CSRuleVariableValue(rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alpha, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV8_ColorFinish_ExteriorKickPanelColorAnswer", RuleVariableTypes.Alpha, winProps.QV8_ColorFinish_ExteriorKickPanelColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Kick Panel Color")) = "No Paint" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
            WorkColumn = "W141"
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryStandardValueRule(62028, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "W141")
        End If

        'Frame Options Color = Cream White (#137) AND Exterior Kick Panel Color = No Paint AND Interior Paint Color = Interior painted different colors, (Window, ColorandFinish, Frame Options Color) = "W137"
        rule.SetMainProperties(62029, 0, 704, 0, 0, 0)
        ' The frame answer here, "Cream White (#137)", differs from rule 62028's "White (#141)",
        ' so at most one of these last two rules applies. When this one does, "W137" replaces any
        ' earlier value.
        If CSRuleVariableValue(rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Alpha, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV8_ColorFinish_ExteriorKickPanelColorAnswer", RuleVariableTypes.Alpha, winProps.QV8_ColorFinish_ExteriorKickPanelColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Kick Panel Color")) = "No Paint" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Alpha, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
            WorkColumn = "W137"
            windowAttributeValue = WorkColumn
            AddHistoryLogEntryStandardValueRule(62029, windowAttributeValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Create, NonCS_BillOfMaterials.BomHistoryTargets.WindowAttribute, "W137")
        End If

        ' The value stays String.Empty if no rule matched, because no default is assigned between
        ' declaration and return.
        Return (windowAttributeValue)
    End Function


#End Region

End Class
