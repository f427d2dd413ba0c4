' Works out bill-of-materials instruction values for two window cases by running ordered rules
' against the window's configuration answers. Each rule that matches overwrites the running result
' and writes a history entry under its own rule id. Case 266 is one flat run of rules, so the last
' rule that matches decides the string it returns. Case 709 splits on the mulling construction
' method and then goes down through nested helpers. Each helper takes the running value, may
' replace it, and returns it. The helpers share one window-properties object whose CF_ and
' CFNotSet_ pairs cache custom-condition results, so a condition worked out in one branch is
' reused by later ones.
Imports WeltaRia.PK140.v140.Interface
Imports ZALDETIA.WindowOptimization.DataTypes
Imports ZALDETIA.Settings

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns the value for instruction case 266 by running seven rules in a fixed order, where
    ''' each match overwrites returnMe. The order matters because a later match replaces an earlier
    ''' one. For example, Paint "No" with Frame Options Color "Cream White (#137)" first gets "W141"
    ''' from rule 11010, then "W137" from rule 43359. If no rule matches, the result is
    ''' String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case266(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim tempWindow As WeltaRia.AWindow
        Dim currentRule As BOMRule
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim tempGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim returnMe As String = String.Empty
        tempWindow = SourceWindow
        SourceWrapping = tempWindow.ParentWrapping
        tempGrilleApp = tempWindow.Grilleapp
        currentRule = New BOMRule
        currentRule.Window = tempWindow
        currentRule.Wrapping = SourceWrapping
        currentRule.GrilleApp = tempGrilleApp
        Dim strTemp As String = String.Empty
        Dim strValue As String = ""
        ' winProps holds the window's answers for this case, and each RuleVariable reads its value
        ' from here. CSRuleVariableValue then resolves the variable in the context of currentRule.
        Dim winProps As New WindowInfo_WNAIV266(tempWindow)

        ' SetMainProperties is called again before every rule so that each CSRuleVariableValue
        ' call and each history entry is tied to the rule now being checked. Skipping it would
        ' evaluate the rule under the previous rule's id.
        currentRule.SetMainProperties(11010, 0, 266, 0, 0, 0)
        ' Rule 11010 matches when Paint is "No" or "Exterior", which means any answer except the
        ' two Yes variants checked further down.
        If ((CSRuleVariableValue(currentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.AWindow, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(currentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.AWindow, "Color / Finish", "Paint")) = "Exterior")) Then
            strTemp = "W141"
            returnMe = strTemp
            AddHistoryLogEntryStandardValueRule(11010, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "W141")
        End If
        ' Rule 43359 needs Frame Options Color "Cream White (#137)" together with Paint "No" or
        ' "Exterior". VB's AndAlso binds tighter than OrElse, and the extra parentheses here group
        ' the same way. Because it runs after 11010, it overrides that rule's "W141" for cream
        ' frames.
        currentRule.SetMainProperties(43359, 0, 266, 0, 0, 0)
        If ((CSRuleVariableValue(currentRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.AWindow, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.AWindow, "Color / Finish", "Paint")) = "No")) OrElse ((CSRuleVariableValue(currentRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.AWindow, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.AWindow, "Color / Finish", "Paint")) = "Exterior")) Then
            strTemp = "W137"
            returnMe = strTemp
            AddHistoryLogEntryStandardValueRule(43359, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "W137")
        End If
        currentRule.SetMainProperties(11011, 0, 266, 0, 0, 0)
        ' Only the Paint answer "Yes (Exterior and Interior Same)" gives a looked-up value instead
        ' of a fixed code. The attribute comes from table "88", keyed on the Paint Color answer.
        If CSRuleVariableValue(currentRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.AWindow, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' SetLookupProperties records the lookup details on the rule before the Paint Color
            ' answer is read. This puts that read, and the history entry, in lookup context.
            currentRule.SetLookupProperties(68, 88, "Paint Color")
            strValue = CSRuleVariableValue(currentRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.Attribute, "Color / Finish", "Paint Color"))
            ' Whatever LookupAttribute returns becomes the result, including an empty string if it
            ' returns one. The history entry uses the lookup-table logger rather than the
            ' fixed-value one.
            strTemp = DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "88")
            returnMe = strTemp
            AddHistoryLogEntryLookupTableRule(11011, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "Paint Color")
        End If
        currentRule.SetMainProperties(11015, 0, 266, 0, 0, 0)
        ' Rule 11015 is independent of the Paint answer. It looks up the Interior Color answer in
        ' table "89" whenever the interior is painted all one colour, and it can replace any value
        ' set above.
        If CSRuleVariableValue(currentRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" Then
            currentRule.SetLookupProperties(69, 89, "Paint Interior Color")
            strValue = CSRuleVariableValue(currentRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Attribute, "Color / Finish", "Interior Color"))
            strTemp = DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "89")
            returnMe = strTemp
            AddHistoryLogEntryLookupTableRule(11015, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "Paint Interior Color")
        End If
        currentRule.SetMainProperties(11017, 0, 266, 0, 0, 0)
        ' Rule 11017 applies to "Interior painted different colors" and looks up the Interior Post
        ' Color answer in table "170". Rules 11015 and 11017 test different values of the same
        ' answer, so at most one of them fires.
        If CSRuleVariableValue(currentRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
            currentRule.SetLookupProperties(144, 170, "Paint Interior Post Color")
            strValue = CSRuleVariableValue(currentRule, New RuleVariable("QV7_ColorFinish_InteriorPostColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_InteriorPostColorAnswer, RuleSections.Attribute, "Color / Finish", "Interior Post Color"))
            strTemp = DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "170")
            returnMe = strTemp
            AddHistoryLogEntryLookupTableRule(11017, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "Paint Interior Post Color")
        End If

        ' Rule 62030 runs after the post-colour lookup. When the post colour is "No Paint" and the
        ' frame is "White (#141)", it replaces that lookup result with the fixed "W141". The
        ' post-colour answer is read here under RuleSections.AWindow, not Attribute.
        currentRule.SetMainProperties(62030, 0, 266, 0, 0, 0)
        If ((CSRuleVariableValue(currentRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.AWindow, "Color / Finish", "Frame Options Color")) = "White (#141)") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV7_ColorFinish_InteriorPostColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_InteriorPostColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Post Color")) = "No Paint")) Then
            strTemp = "W141"
            returnMe = strTemp
            AddHistoryLogEntryStandardValueRule(62030, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "W141")
        End If
        ' Rule 62031 is the cream counterpart of 62030 and sets "W137" under the same interior
        ' conditions. Frame Options Color cannot equal both "White (#141)" and "Cream White
        ' (#137)" at once, so at most one of these two fires.
        currentRule.SetMainProperties(62031, 0, 266, 0, 0, 0)
        If ((CSRuleVariableValue(currentRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.AWindow, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors") AndAlso (CSRuleVariableValue(currentRule, New RuleVariable("QV7_ColorFinish_InteriorPostColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_InteriorPostColorAnswer, RuleSections.AWindow, "Color / Finish", "Interior Post Color")) = "No Paint")) Then
            strTemp = "W137"
            returnMe = strTemp
            AddHistoryLogEntryStandardValueRule(62031, returnMe, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "W137")
        End If
        ' This is the value from the last rule that matched, or String.Empty when none did.
        Return returnMe
    End Function
    ''' <summary>
    ''' Returns the value for instruction case 709 by choosing one of two rule subtrees based on the
    ''' mulling construction method. Both branches share currentRule, winProps and lookupAttributes,
    ''' so conditions cached in winProps carry over between the helpers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim tempWindow As WeltaRia.AWindow
        Dim currentRule As BOMRule
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim tempGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim returnMe As String = String.Empty
        tempWindow = SourceWindow
        SourceWrapping = tempWindow.ParentWrapping
        tempGrilleApp = tempWindow.Grilleapp
        currentRule = New BOMRule
        currentRule.Window = tempWindow
        currentRule.Wrapping = SourceWrapping
        currentRule.GrilleApp = tempGrilleApp
        Dim winProps As New WindowInfo_WNAIV709(tempWindow)
        ' lookupAttributes wraps the source window and assembly id. Each custom condition below
        ' receives it through CustomBOMValueConditionParam.
        Dim lookupAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Rule 61708 (not "Box to Box - Modular") and rule 61709 (equal to it) test opposite
        ' results of the same comparison, so exactly one subtree adds to the result.
        currentRule.SetMainProperties(61708, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(currentRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.AWindow, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular") Then
            returnMe = GetWindowInstructionValue_Case709_R61708(AssemblyID, InstructionID, returnMe, currentRule, winProps, lookupAttributes)
        End If
        currentRule.SetMainProperties(61709, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(currentRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.AWindow, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
            returnMe = GetWindowInstructionValue_Case709_R61709(AssemblyID, InstructionID, returnMe, currentRule, winProps, lookupAttributes)
        End If
        ' This returns whatever the chosen subtree left in returnMe, starting from String.Empty.
        Return returnMe
    End Function
    ''' <summary>
    ''' Splits on the Direct Set Sidelite Options answer. Any of the five listed values goes to
    ''' R61714, and any other value, including an empty answer, goes to R61711. The two tests are
    ''' complementary, so only one helper runs. rc is passed in and returned so that an earlier
    ''' value survives when neither helper changes it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61708(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(61711, 0, 0, 0, 0, 0)
        ' All five inequalities must hold, which is the negation of the OrElse list under rule
        ' 61714. If you add a value to one list, add it to the other as well.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) <> "1/2 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) <> "3/4 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) <> "53") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) <> "64") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) <> "Other")) Then
            rc = GetWindowInstructionValue_Case709_R61711(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(61714, 0, 0, 0, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) = "53") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) = "64") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.AWindow, "Unit Type", "Direct Set Sidelite Options")) = "Other")) Then
            rc = GetWindowInstructionValue_Case709_R61714(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' If the sidelite is a cut slab, the decision goes to R62132, which returns "S" or "F"
    ''' depending on the assembly. Otherwise the result is a fixed "F" logged under rule 62131.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61711(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strTemp As String = String.Empty
        ' CustomCondition runs only while the CFNotSet_ flag is still True. Clearing the flag
        ' caches the result on winProps, so later checks in this call reuse it.
        If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
        End If
        If (winProps.CF_IsSideliteCutSlab) Then
            rc = GetWindowInstructionValue_Case709_R62132(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The flag was cleared by the block above, so this repeat does not call CustomCondition
        ' again. The Not test below sees the same cached value, which keeps the two branches
        ' mutually exclusive.
        If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
        End If
        If Not (winProps.CF_IsSideliteCutSlab) Then
            strTemp = "F"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(62131, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Picks "S" or "F" by whether a custom sidelite exists, reading the left-named condition for
    ''' assembly 15 and the right-named one for assembly 16. For any other assembly id, no condition
    ''' is evaluated, neither branch matches, and rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R62132(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strTemp As String = String.Empty
        ' Only the condition for this assembly's own side is evaluated, so for assembly 15 the
        ' right-side condition is never computed.
        If (AssemblyID = 15) Then
            If winProps.CFNotSet_HasCustomLeftSidelite Then
                winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomLeftSidelite = False
            End If
        End If
        If (AssemblyID = 16) Then
            If winProps.CFNotSet_HasCustomRightSidelite Then
                winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomRightSidelite = False
            End If
        End If
        ' Grouped as (15 AndAlso left) OrElse (16 AndAlso right), because AndAlso binds tighter
        ' than OrElse. Short-circuiting means an id check that fails skips reading that side's
        ' cached flag. For example, assembly 16 with a custom right sidelite gives "S" under rule
        ' 61713.
        If (AssemblyID = 15) AndAlso (winProps.CF_HasCustomLeftSidelite) OrElse ((AssemblyID = 16) AndAlso ((winProps.CF_HasCustomRightSidelite))) Then
            strTemp = "S"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(61713, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "S")
        End If
        ' These blocks repeat the lazy evaluation so the "F" test below has its flag set up, but a
        ' condition already computed above is not recomputed.
        If (AssemblyID = 15) Then
            If winProps.CFNotSet_HasCustomLeftSidelite Then
                winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomLeftSidelite = False
            End If
        End If
        If (AssemblyID = 16) Then
            If winProps.CFNotSet_HasCustomRightSidelite Then
                winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomRightSidelite = False
            End If
        End If
        ' This is the exact negation of the "S" test for ids 15 and 16, so one of the two fires
        ' for those ids. For example, assembly 15 without a custom left sidelite gives "F" under
        ' rule 61706.
        If (AssemblyID = 15) AndAlso Not (winProps.CF_HasCustomLeftSidelite) OrElse ((AssemblyID = 16) AndAlso Not ((winProps.CF_HasCustomRightSidelite))) Then
            strTemp = "F"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(61706, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' The same pattern as R62132, but it uses the plain HasLeftSidelite and HasRightSidelite
    ''' conditions and logs "F" under 61710 or "S" under 61716. Here the "F" test comes first. For
    ''' ids 15 and 16 the two tests are exclusive, so the order does not change the result, and
    ''' other ids leave rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61714(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strTemp As String = String.Empty
        If (AssemblyID = 15) Then
            If winProps.CFNotSet_HasLeftSidelite Then
                winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasLeftSidelite = False
            End If
        End If
        If (AssemblyID = 16) Then
            If winProps.CFNotSet_HasRightSidelite Then
                winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasRightSidelite = False
            End If
        End If
        ' Assembly 15 with no left sidelite, or 16 with no right sidelite, gives "F". The id check
        ' runs first, so the other side's flag is never read.
        If (AssemblyID = 15) AndAlso Not (winProps.CF_HasLeftSidelite) OrElse ((AssemblyID = 16) AndAlso Not ((winProps.CF_HasRightSidelite))) Then
            strTemp = "F"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(61710, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "F")
        End If
        If (AssemblyID = 15) Then
            If winProps.CFNotSet_HasLeftSidelite Then
                winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasLeftSidelite = False
            End If
        End If
        If (AssemblyID = 16) Then
            If winProps.CFNotSet_HasRightSidelite Then
                winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasRightSidelite = False
            End If
        End If
        ' Assembly 15 with a left sidelite, or 16 with a right sidelite, gives "S". The condition
        ' values come from the cache filled by the blocks above.
        If (AssemblyID = 15) AndAlso (winProps.CF_HasLeftSidelite) OrElse ((AssemblyID = 16) AndAlso ((winProps.CF_HasRightSidelite))) Then
            strTemp = "S"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(61716, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "S")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Sends the modular branch by parent sidelite position. When the parent is neither a modular
    ''' left nor a modular right sidelite, the result comes from R61718. When it is either one, the
    ''' result comes from R61719. The conditions are evaluated only as far as the decision needs
    ''' them.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61709(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If winProps.CFNotSet_IsParentModularRightSidelite Then
            winProps.CF_IsParentModularRightSidelite = CustomCondition("IsParentModularRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsParentModularRightSidelite = False
        End If
        ' The left condition is computed only when the right one is False, because a True right
        ' already rules out the "neither" case.
        If Not (winProps.CF_IsParentModularRightSidelite) Then
            If winProps.CFNotSet_IsParentModularLeftSidelite Then
                winProps.CF_IsParentModularLeftSidelite = CustomCondition("IsParentModularLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsParentModularLeftSidelite = False
            End If
        End If
        ' If the right flag is True, AndAlso stops before reading the left flag, which may not
        ' have been computed yet. Otherwise the block above has already set it.
        If Not ((winProps.CF_IsParentModularRightSidelite)) AndAlso Not ((winProps.CF_IsParentModularLeftSidelite)) Then
            rc = GetWindowInstructionValue_Case709_R61718(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' This makes sure the left flag is computed before the test below, even when the right
        ' flag was True earlier and left was skipped.
        If winProps.CFNotSet_IsParentModularLeftSidelite Then
            winProps.CF_IsParentModularLeftSidelite = CustomCondition("IsParentModularLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsParentModularLeftSidelite = False
        End If
        ' The right flag only matters here when left is False. In that case it has been computed,
        ' either at the start of this method or in this block.
        If Not (winProps.CF_IsParentModularLeftSidelite) Then
            If winProps.CFNotSet_IsParentModularRightSidelite Then
                winProps.CF_IsParentModularRightSidelite = CustomCondition("IsParentModularRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsParentModularRightSidelite = False
            End If
        End If
        ' OrElse returns True as soon as left is True, and otherwise reads the right flag, which
        ' the code above guarantees has been computed. This test is the exact negation of the one
        ' that led to R61718, so only one of the two helpers runs.
        If (winProps.CF_IsParentModularLeftSidelite) OrElse ((winProps.CF_IsParentModularRightSidelite)) Then
            rc = GetWindowInstructionValue_Case709_R61719(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' This is the end of the branch for non-modular parent sidelites, where there is nothing more
    ''' to decide.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61718(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV709, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strTemp As String = String.Empty
        ' The condition is the constant True, so reaching this method always sets rc to "F" and
        ' logs it under rule 61707, whatever value rc came in with.
        If True Then
            strTemp = "F"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(61707, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Fixed_Value, BomHistoryTargets.Final_Value, "F")
        End If
        Return rc
    End Function
End Class
