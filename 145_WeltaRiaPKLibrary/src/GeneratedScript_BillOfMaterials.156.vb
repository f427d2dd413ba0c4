' Computes bill-of-materials color and finish values for two window instruction cases by testing a
' window's question answers against fixed text rules. Each rule first points a BOMRule at one part
' property with SetMainProperties and evaluates its conditions through CSRuleVariableValue. On a
' match it either assigns a literal code, or calls SetLookupProperties, reads a lookup answer and
' converts it with DataAccess.LookupAttribute. Every match writes a history entry for its own
' property, but all rules share one rc, so a later match replaces an earlier one in the returned
' string while every history entry stays. The case 35 method works on a rule object and answer set
' supplied by its caller, while the case 705 method builds both from the window it receives.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.VSAPKLibrary.BusinessLayer
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue Methods"

#Region "Case Id=35"

    ''' <summary>
    ''' Sets up to two stain properties for case 35 from the window's answers. Because rc is
    ''' passed ByVal, the caller's variable never changes. When no rule matches, the function
    ''' returns rc exactly as it came in. Otherwise it returns the value of the last rule that
    ''' matched, and each matching rule writes its own history entry against its own property.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case35_R61826(ByVal AssemblyID As Integer,
                                                             ByVal InstructionID As Integer,
                                                             ByVal rc As String,
                                                             ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                                                             ByVal winProps As WindowInfo_WNAIV35) As String
        ' Holds the value a matching rule produces before it is copied into rc; only rc is
        ' returned.
        Dim bomValue As String = String.Empty
        Dim lookupValue As String = ""

        ' The rule object is pointed at the exterior stain color property for case 35 before the
        ' first rule's variables are read through it.
        oRule.SetMainProperties(Global.PK1.En.BOMPartProperties.EXTERIORSTAINCOLOR, 0, 35)

        'If "QV_ColorFinish_ExteriorGlassMouldingPainting" = "No Paint" Then 
        'OR "QV_ColorFinish_ExteriorPaintColor" = "Exterior painted all same color" AND "QV_UnitType_FiberglassSlabPainting" = "No Paint" 
        'OR "QV_ColorFinish_Paint" = "Yes (Exterior and Interior Same)" AND "QV_UnitType_FiberglassSlabPainting" = "No Paint" 
        'OR "QV_ColorFinish_Paint" = "No" 
        'OR "QV_ColorFinish_Paint" = "Interior" 
        'BOM = NONE
        If CSRuleVariableValue(oRule, New RuleVariable("QV26_ColorFinish_ExteriorGlassMouldingPaintingAnswer", RuleVariableTypes.String, winProps.QV26_ColorFinish_ExteriorGlassMouldingPaintingAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Glass Moulding Painting")) = "No Paint" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.String, winProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.String, winProps.QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.String, winProps.QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "No" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "Interior" Then
            ' AndAlso binds tighter than OrElse, so this block runs in three cases: the moulding
            ' answer is No Paint; the Exterior Paint Color test or the Paint "Yes (Exterior and
            ' Interior Same)" test holds together with a No Paint fiberglass slab; or Paint is No
            ' or Interior. For example, Paint "Yes (Exterior and Interior Same)" with any slab
            ' answer other than No Paint fails. The first true alternative ends evaluation, so the
            ' later CSRuleVariableValue calls are skipped.
            bomValue = "NONE"
            ' rc takes the literal here, but a later matching rule in this method can still
            ' replace it.
            rc = bomValue
            AddHistoryLogEntryStandardValueRule(Global.PK1.En.BOMPartProperties.EXTERIORSTAINCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "NONE")

        End If
        ' Set again for the second exterior stain rule, so its reads go through oRule pointed at
        ' exterior stain color for case 35, whether or not the first rule matched. Both rules
        ' target the same property: if both match, the lookup result replaces "NONE" in rc and
        ' both history entries remain.
        oRule.SetMainProperties(Global.PK1.En.BOMPartProperties.EXTERIORSTAINCOLOR, 0, 35)

        'If "QV_ColorFinish_Stainingmode" = "Factory Staining" 
        'AND "QV_UnitType_SlabMaterial" = "Fiberglass" 
        'AND "QV_ColorFinish_Stain" = "Stain Exterior Only" 
        'OR "QV_UnitType_SlabMaterial" = "Fiberglass" 
        'AND "QV_ColorFinish_Stainingmode" = "Factory Staining" 
        'AND "QV_ColorFinish_Stain" = "Yes (Interior and Exterior different)" 
        'BOMSPECS = LOOKUP TABLE 394 459 Stain Door Exterior Color BOMValue
        If (CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_StainingmodeAnswer", RuleVariableTypes.String, winProps.QV27_ColorFinish_StainingmodeAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Staining mode")) = "Factory Staining" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.String, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.ssQuestionVariables, "Unit Type", "Slab Material")) = "Fiberglass" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_StainAnswer", RuleVariableTypes.String, winProps.QV28_ColorFinish_StainAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Stain")) = "Stain Exterior Only") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.String, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.ssQuestionVariables, "Unit Type", "Slab Material")) = "Fiberglass" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_StainingmodeAnswer", RuleVariableTypes.String, winProps.QV27_ColorFinish_StainingmodeAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Staining mode")) = "Factory Staining" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_StainAnswer", RuleVariableTypes.String, winProps.QV28_ColorFinish_StainAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Stain")) = "Yes (Interior and Exterior different)") Then
            ' Called before the exterior stain color answer is read, so that read, tagged as a
            ' lookup variable, goes through a rule object that already carries the table
            ' identifiers and label.
            oRule.SetLookupProperties(394, 459, "Stain Door Exterior Color")
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_ExteriorStainColorAnswer", RuleVariableTypes.String, winProps.QV29_ColorFinish_ExteriorStainColorAnswer, RuleSections.ssLookupVariables, "Color / Finish", "Exterior Stain Color"))
            ' The answer text is converted with table number "459", the same number as the second
            ' SetLookupProperties argument, passed here as text; the two middle arguments are
            ' empty.
            bomValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "459")
            rc = bomValue
            AddHistoryLogEntryLookupTableRule(Global.PK1.En.BOMPartProperties.EXTERIORSTAINCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Stain Door Exterior Color")

        End If
        ' Switches oRule to the door leaf stain color property before the third rule. That rule
        ' compares the Stain answer with "Yes (Interior and Exterior)", a text that neither
        ' alternative of the rule above uses.
        oRule.SetMainProperties(Global.PK1.En.BOMPartProperties.DOORLEAFSTAINCOLOR, 0, 35)

        'If "QV_UnitType_SlabMaterial" = "Fiberglass" 
        'AND "QV_ColorFinish_Stainingmode" = "Factory Staining" 
        'AND "QV_ColorFinish_Stain" = "Yes (Interior and Exterior)" 
        'BOMSPECS =LOOKUP TABLE 396 461 Stain Factory Colors BOMValue
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.String, winProps.QV22_UnitType_SlabMaterialAnswer, RuleSections.ssQuestionVariables, "Unit Type", "Slab Material")) = "Fiberglass" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_StainingmodeAnswer", RuleVariableTypes.String, winProps.QV27_ColorFinish_StainingmodeAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Staining mode")) = "Factory Staining" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_StainAnswer", RuleVariableTypes.String, winProps.QV28_ColorFinish_StainAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Stain")) = "Yes (Interior and Exterior)" Then
            ' Uses table pair 396 and 461 with the label that the history entry below repeats.
            oRule.SetLookupProperties(396, 461, "Stain Factory Colors")
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_FactoryStainColorAnswer", RuleVariableTypes.String, winProps.QV30_ColorFinish_FactoryStainColorAnswer, RuleSections.ssLookupVariables, "Color / Finish", "Factory Stain Color"))
            ' The factory stain color answer is converted with table "461", again matching the
            ' second SetLookupProperties argument.
            bomValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "461")
            rc = bomValue
            ' Logged against the door leaf property, so this entry stays separate from the
            ' exterior stain entries even though the returned rc is shared.
            AddHistoryLogEntryLookupTableRule(Global.PK1.En.BOMPartProperties.DOORLEAFSTAINCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Stain Factory Colors")

        End If
        ' Worked example: Paint "No", slab "Fiberglass", staining mode "Factory Staining" and
        ' Stain "Yes (Interior and Exterior)". The first rule sets "NONE" for exterior stain
        ' color, the second fails, and the third replaces rc with the table 461 result. The caller
        ' receives the door leaf value, while both history entries are kept.
        Return rc
    End Function
#End Region

#Region "Case Id=705"
    ''' <summary>
    ''' Derives up to seven color codes for case 705 from one window and returns the last one set,
    ''' or String.Empty when no rule matches. Unlike the case 35 method, it creates its own BOMRule
    ''' and attaches the window, the window's parent wrapping and its grille app. It reads all
    ''' answers through a WindowInfo_WNAIV705 built from the same window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case705(ByVal SourceWindow As WeltaRia.AWindow,
                                                       ByVal AssemblyID As Integer,
                                                       ByVal InstructionID As Integer) As String
        ' TargetWindow is the same reference as SourceWindow; a Nothing window raises an exception
        ' at the ParentWrapping access below.
        Dim TargetWindow As WeltaRia.AWindow = SourceWindow
        Dim TargetVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim TargetGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim Rule As BOMRule
        ' Starts empty, so String.Empty is what comes back when none of the seven rules matches.
        Dim rc As String = String.Empty


        TargetVSAWrapping = TargetWindow.ParentWrapping
        TargetGrilleApp = TargetWindow.Grilleapp
        ' A fresh rule object per call, so no rule state is shared with other calls of this
        ' method.
        Rule = New BOMRule

        Rule.Window = TargetWindow
        Rule.Wrapping = TargetVSAWrapping
        Rule.GrilleApp = TargetGrilleApp

        Dim bomValue As String = String.Empty
        Dim lookupValue As String = ""
        ' Holds each rule's condition result in turn; it is overwritten before every If below.
        Dim ok As Boolean

        ' Built once from TargetWindow; every rule below reads its answers through this one
        ' object.
        Dim winRulProps As WindowInfo_WNAIV705 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV705(TargetWindow)

        ' Each rule repeats this pattern: SetMainProperties names the property that the rule's
        ' history entry is written against, for case 705.
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.INNERHINGESFINISHCOLOR, 0, 705)

        'If "QV_ColorFinish_Paint" = "No" 
        'OR "QV_ColorFinish_Paint" = "Interior" 
        'BOM = W141
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winRulProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "No" _
        OrElse CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winRulProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "Interior"
        ' Matches when Paint is No or Interior; OrElse skips the second read when the first
        ' comparison holds.
        If ok Then
            bomValue = "W141"
            rc = bomValue
            AddHistoryLogEntryStandardValueRule(Global.PK1.En.BOMPartProperties.INNERHINGESFINISHCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W141")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.INTERIORCOLOR, 0, 705)

        'If "QV_ColorFinish_FrameOptionsColor" = "Cream White (#137)" 
        'AND "QV_ColorFinish_Paint" = "No" 
        'OR "QV_ColorFinish_FrameOptionsColor" = "Cream White (#137)" 
        'AND "QV_ColorFinish_Paint" = "Interior" BOM = W137
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.String, winRulProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winRulProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "No" _
        OrElse CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.String, winRulProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winRulProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "Interior"
        ' Because AndAlso binds tighter than OrElse, this means Cream White with Paint No, or
        ' Cream White with Paint Interior. Cream White with Paint "Yes (Exterior and Interior
        ' Same)" fails, and so does White (#141) with Paint No.
        If ok Then
            bomValue = "W137"
            rc = bomValue
            AddHistoryLogEntryStandardValueRule(Global.PK1.En.BOMPartProperties.INTERIORCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W137")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.EXTERIORCOLOR, 0, 705)

        'If "QV_ColorFinish_Paint" = "Yes (Exterior and Interior Same)" 
        'BOMSPECS=LOOKUP TABLE 68 88 Paint Color BOMValue
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.String, winRulProps.QV2_ColorFinish_PaintAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        If ok Then
            ' Set before the paint color answer is read as a lookup variable, with table pair 68
            ' and 88.
            Rule.SetLookupProperties(68, 88, "Paint Color")
            lookupValue = CSRuleVariableValue(Rule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winRulProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.ssLookupVariables, "Color / Finish", "Paint Color"))
            ' Converted with table "88", the second SetLookupProperties argument as text.
            bomValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "88")
            rc = bomValue
            AddHistoryLogEntryLookupTableRule(Global.PK1.En.BOMPartProperties.EXTERIORCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Color")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.EXTERIORTOCOLOR, 0, 705)

        'If "QV_ColorFinish_ExteriorPaintColor" = "Exterior painted all same color" 
        'BOMSPECS = LOOKUP TABLE 141 166 Paint Exterior Color BOMValue
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.String, winRulProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color"
        ' Only the answer "Exterior painted all same color" selects this lookup; the toe kick rule
        ' below tests "Exterior painted different colors" on the same question.
        If ok Then
            Rule.SetLookupProperties(141, 166, "Paint Exterior Color")
            lookupValue = CSRuleVariableValue(Rule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winRulProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ssLookupVariables, "Color / Finish", "Exterior Color"))
            ' Table "166" matches the second argument passed to SetLookupProperties above.
            bomValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "166")
            rc = bomValue
            AddHistoryLogEntryLookupTableRule(Global.PK1.En.BOMPartProperties.EXTERIORTOCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Exterior Color")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.TOEKICKCOLOR, 0, 705)

        'If "QV_ColorFinish_ExteriorPaintColor" = "Exterior painted different colors" 
        'BOMSPECS = LOOKUP TABLE 393 457 Paint Exterior Kick Panel Color BOMValue
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.String, winRulProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        If ok Then
            Rule.SetLookupProperties(393, 457, "Paint Exterior Kick Panel Color")
            ' The kick panel answer is read here from the lookup section and converted through
            ' table "457".
            lookupValue = CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorKickPanelColorAnswer", RuleVariableTypes.String, winRulProps.QV7_ColorFinish_ExteriorKickPanelColorAnswer, RuleSections.ssLookupVariables, "Color / Finish", "Exterior Kick Panel Color"))
            bomValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "457")
            rc = bomValue
            AddHistoryLogEntryLookupTableRule(Global.PK1.En.BOMPartProperties.TOEKICKCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "Paint Exterior Kick Panel Color")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.JAMBTOCOLOR, 0, 705)

        'If "QV_ColorFinish_FrameOptionsColor" = "Cream White (#137)" 
        'AND "QV_ColorFinish_ExteriorPaintColor" = "Exterior painted different colors" 
        'AND "QV_ColorFinish_ExteriorKickPanelColor" = "No Paint" BOM = W137
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.String, winRulProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.String, winRulProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorKickPanelColorAnswer", RuleVariableTypes.String, winRulProps.QV7_ColorFinish_ExteriorKickPanelColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Kick Panel Color")) = "No Paint"
        ' Reads the kick panel answer as a question variable and needs it to be No Paint together
        ' with "Exterior painted different colors". When this rule matches, the toe kick rule
        ' above matched as well and looked up "No Paint" in table 457.
        If ok Then
            bomValue = "W137"
            rc = bomValue
            AddHistoryLogEntryStandardValueRule(Global.PK1.En.BOMPartProperties.JAMBTOCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W137")

        End If
        Rule.SetMainProperties(Global.PK1.En.BOMPartProperties.JAMBFROMCOLOR, 0, 705)

        'If "QV_ColorFinish_FrameOptionsColor" = "White (#141)" 
        'AND "QV_ColorFinish_ExteriorPaintColor" = "Exterior painted different colors" 
        'AND "QV_ColorFinish_ExteriorKickPanelColor" = "No Paint" BOM = W141
        ok = CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.String, winRulProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Frame Options Color")) = "White (#141)" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.String, winRulProps.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" _
            AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorKickPanelColorAnswer", RuleVariableTypes.String, winRulProps.QV7_ColorFinish_ExteriorKickPanelColorAnswer, RuleSections.ssQuestionVariables, "Color / Finish", "Exterior Kick Panel Color")) = "No Paint"
        ' Differs from the jamb-to rule only in the frame color text: White (#141) here, Cream
        ' White (#137) there. The literal it sets, W141, differs too.
        If ok Then
            bomValue = "W141"
            rc = bomValue
            AddHistoryLogEntryStandardValueRule(Global.PK1.En.BOMPartProperties.JAMBFROMCOLOR, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.InsertValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "W141")

        End If
        ' Worked example: Paint "Interior", frame "Cream White (#137)", "Exterior painted
        ' different colors" and kick panel "No Paint". The inner hinge rule sets W141, the
        ' interior rule sets W137, and the toe kick rule sets the table 457 value. The jamb-to
        ' rule then sets W137 and jamb-from fails, so the method returns "W137" while four history
        ' entries are kept.
        Return rc
    End Function

#End Region

#End Region

End Class
