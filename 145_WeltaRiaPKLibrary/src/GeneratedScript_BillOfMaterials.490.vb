' Builds part ID strings for bill-of-materials entries for two window cases, 242 and 243, by
' running ordered chains of rule steps. Before each rule is tested, SetMainProperties gives the
' rule number, so CSRuleVariableValue reads question answers under that rule. A step that passes
' either replaces rc (SetValue) or appends to it (AppendValue), and logs the same action to
' history. Dispatcher methods pick sub-rule methods and pass rc in and back out. Custom conditions
' are evaluated lazily and cached on the winProps object through paired CFNotSet_/CF_ members, so
' every method given the same winProps shares the cached results.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    '''''''''''''''''''''''''''''''''''''
    ' WNPC242
    '''''''''''''''''''''''''''''''''''''
    Private Function GetWindowPartIDValue_Case242_R84748(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC242, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Sends case 242 to one of two sub-rules based on the PVC multipurpose moulding answer.
        ' The two tests are exact complements on the same answer, so for a stable answer only one
        ' sub-rule runs. "Aluminum Capping Clip" goes to R84754, and any other answer goes to
        ' R84749.
        oRule.SetMainProperties(84749, 0, 0, 0, 0, 0)
        Dim bConditionMet As Boolean = CBool((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) <> "Aluminum Capping Clip"))
        If bConditionMet Then
            ' The sub-rule may replace rc outright, so its return value must be assigned back.
            ' Discarding it would lose the part ID that was built.
            rc = GetWindowPartIDValue_Case242_R84749(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(84754, 0, 0, 0, 0, 0)
        bConditionMet = CBool((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip"))
        If bConditionMet Then
            rc = GetWindowPartIDValue_Case242_R84754(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' rc comes back unchanged only if neither branch ran, which the complementary tests rule
        ' out for a stable answer.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the non-capping-clip part ID in four ordered steps: set "HA___", append a frame color
    ''' code looked up from table 382, optionally reset to "HA___W", then always append "VCLP". The
    ''' entrance-door step uses SetValue, so it throws away the looked-up suffix. An entrance
    ''' product with "Aluminum Capped Outside" therefore ends as "HA___WVCLP". Any other window ends
    ''' as "HA___", then the looked-up code, then "VCLP".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case242_R84749(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC242, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sFinalVal As String = String.Empty
        Dim bConditionMet As Boolean
        Dim sLookupAttribute As String
        sLookupAttribute = ""
        ' The condition is fixed to True, so rc is always reset here and any incoming rc value is
        ' discarded.
        bConditionMet = True
        If bConditionMet Then
            '______ Lookup Value - ... --------------------------------
            sFinalVal = "HA___"
            rc = sFinalVal
            ' Records the SetValue action, so the history shows rc being replaced rather than
            ' extended.
            AddHistoryLogEntryStandardValueRule(84747, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "HA___")
            ' Switches the rule context to 84750 before the lookup. The answer read next and the
            ' lookup log entry are then attributed to that rule.
            oRule.SetMainProperties(84750, 0, 0, 242, 0, 0)

            ' Define the attributes for the lookup


            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' Reads the frame options color answer in the Lookup section and uses it as the key
            ' into lookup table "382". That is the same table id given to SetLookupProperties just
            ' above, and the other two key arguments are passed empty.
            sLookupAttribute = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Lookup, "Color / Finish", "Frame Options Color"))
            sFinalVal = DataAccess.LookupAttribute(sLookupAttribute, String.Empty, String.Empty, "382")
            ' Appends rather than assigns, so rc keeps the "HA___" prefix. If the lookup yields an
            ' empty string, rc stays "HA___" at this point.
            rc = rc & sFinalVal
            AddHistoryLogEntryLookupTableRule(84750, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")

        End If

        oRule.SetMainProperties(84751, 0, 0, 242, 0, 0)
        ' AndAlso short-circuits, so the exterior frame material answer is read only when the
        ' product type is an entrance. For other product types this rule is skipped without
        ' reading that answer.
        bConditionMet = (winProps.iPType = ProductTypes.ptEntrance AndAlso _
            CBool((CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside")))
        If bConditionMet Then
            '______ Static Value - HA___W --------------------------------
            sFinalVal = "HA___W"
            ' Uses assignment rather than concatenation, which drops both "HA___" and the
            ' looked-up color suffix added above.
            rc = sFinalVal
            AddHistoryLogEntryStandardValueRule(84751, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "HA___W")
        End If

        ' Always runs, so every result of this sub-rule ends in "VCLP", whichever earlier branch
        ' applied.
        bConditionMet = True
        If bConditionMet Then
            '______ Static Value - VCLP --------------------------------
            sFinalVal = "VCLP"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(84752, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VCLP")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the capping-clip part ID: "HH___", then color suffixes, then "ACC". VW needs all four
    ''' color answers to avoid both brown and black, which is exactly the negation of (BR or BK). So
    ''' either VW is appended, or at least one of BR and BK is. For example, Paint Color brown with
    ''' the other answers different gives "HH___BRACC". One answer brown and another black gives
    ''' "HH___BRBKACC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case242_R84754(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC242, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sFinalVal As String = String.Empty
        Dim bConditionMet As Boolean

        bConditionMet = True
        If bConditionMet Then
            '______ Static Value - HH___ --------------------------------
            sFinalVal = "HH___"
            ' Replaces whatever rc the dispatcher passed in, so this sub-rule's output never
            ' depends on earlier rules.
            rc = sFinalVal
            AddHistoryLogEntryStandardValueRule(84753, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "HH___")
        End If

        ' All three color rules set the second argument to 13 and the case to 242. Each rule
        ' number is reused as the id in that rule's history entry.
        oRule.SetMainProperties(84809, 13, 0, 242, 0, 0)
        ' The AndAlso chain stops reading answers at the first one equal to brown or black, so the
        ' later answers are not evaluated in that case.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) <> "A-23 gentek black")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV8_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-19 gentek commercial brown")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV8_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-23 gentek black")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-19 gentek commercial brown")
        bConditionMet = bConditionMet AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-23 gentek black")
        If bConditionMet Then
            '______ Static Value - VW --------------------------------
            sFinalVal = "VW"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(84809, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VW")
        End If

        oRule.SetMainProperties(84810, 13, 0, 242, 0, 0)
        ' OrElse stops at the first brown answer. The checking order is Paint Color, Exterior
        ' Color, Exterior Frame Paint Colors, then Exterior Frame Stopper Color.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV8_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown")
        If bConditionMet Then
            '______ Static Value - BR --------------------------------
            sFinalVal = "BR"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(84810, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(84811, 13, 0, 242, 0, 0)
        ' Evaluated independently of the brown rule, so BK follows BR when both colors appear in
        ' different answers.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.QuestionVariable, winProps.QV9_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV8_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black")
        If bConditionMet Then
            '______ Static Value - BK --------------------------------
            sFinalVal = "BK"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(84811, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "BK")
        End If

        ' Unconditional final step, so every result of this sub-rule ends in "ACC".
        bConditionMet = True
        If bConditionMet Then
            '______ Static Value - ACC --------------------------------
            sFinalVal = "ACC"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(84755, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "ACC")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Starts from "HH___WCSTP" and appends up to four markers in this order: "1", "2", "3", "F".
    ''' "2" and "3" need different moulding answers, so at most one of them is added. Any input that
    ''' adds "1" also passes the F test, which repeats those checks and accepts magnetic
    ''' weatherstrip without checking the material. For example, "No Door Stopper" gives
    ''' "HH___WCSTP1F". A magnetic weatherstrip on a non-wood frame with "PVC Multipurpose moulding"
    ''' and all three custom conditions false gives "HH___WCSTP12F".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case242_R66278(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC242, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sFinalVal As String = String.Empty
        Dim bConditionMet As Boolean

        bConditionMet = True
        If bConditionMet Then
            '______ Static Value - HH___WCSTP --------------------------------
            sFinalVal = "HH___WCSTP"
            rc = sFinalVal
            AddHistoryLogEntryStandardValueRule(32739, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "HH___WCSTP")
        End If

        oRule.SetMainProperties(32735, 0, 0, 242, 0, 0)
        ' The "1" rule is an OR over, in order: moulding "No Multipurpose Moulding" or "No Door
        ' Stopper", then A11I482Cas, A11I481Cas and A11I483Cas, then magnetic weatherstrip on a
        ' frame whose exterior material is not "Wood".
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        ' An "If Not bConditionMet" followed by an assignment acts as OrElse: the custom condition
        ' is fetched only when nothing earlier matched. The CFNotSet_ flag guards the
        ' CustomCondition call, and the cached CF_ value is reused by the later rules in this
        ' method.
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bConditionMet = winProps.CF_A11I482Cas
        End If
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bConditionMet = winProps.CF_A11I481Cas
        End If
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bConditionMet = winProps.CF_A11I483Cas
        End If
        ' The inner AndAlso has its own parentheses, so the non-wood check applies only to the
        ' weatherstrip test and not to the earlier alternatives.
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionVariable, winProps.QV10_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" AndAlso _
            CBool((CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) <> "Wood")))
        If bConditionMet Then
            '______ Static Value - 1 --------------------------------
            sFinalVal = "1"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(32735, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "1")
        End If

        oRule.SetMainProperties(32734, 0, 0, 242, 0, 0)
        ' The "2" rule is an AND: moulding "PVC Multipurpose moulding" and none of the three
        ' custom conditions true. Assigning Not CF_ inside "If bConditionMet" acts as AndAlso Not.
        ' Once the rule fails, the remaining conditions are not fetched.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If bConditionMet Then
            ' If the "1" rule already fetched this condition, the cached CF_ value is used and
            ' CustomCondition is not called again.
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I482Cas
        End If
        If bConditionMet Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I481Cas
        End If
        If bConditionMet Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I483Cas
        End If
        If bConditionMet Then
            '______ Static Value - 2 --------------------------------
            sFinalVal = "2"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(32734, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "2")
        End If

        oRule.SetMainProperties(32736, 0, 0, 242, 0, 0)
        ' Same structure as the "2" rule, but for "Two Steps PVC Installation moulding with WS
        ' guard". The answer cannot equal both strings, so "2" and "3" are never both appended.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        If bConditionMet Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I482Cas
        End If
        If bConditionMet Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I481Cas
        End If
        If bConditionMet Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bConditionMet = Not winProps.CF_A11I483Cas
        End If
        If bConditionMet Then
            '______ Static Value - 3 --------------------------------
            sFinalVal = "3"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(32736, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "3")
        End If

        oRule.SetMainProperties(62280, 0, 0, 242, 0, 0)
        ' The "F" rule starts with the same OR as the "1" rule, but accepts magnetic weatherstrip
        ' on any frame material. It then adds A11I519Cfd and the entrance product type as further
        ' alternatives.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bConditionMet = winProps.CF_A11I482Cas
        End If
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bConditionMet = winProps.CF_A11I481Cas
        End If
        If Not bConditionMet Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bConditionMet = winProps.CF_A11I483Cas
        End If
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionVariable, winProps.QV10_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If Not bConditionMet Then
            ' A11I519Cfd is fetched only when every earlier alternative failed, and its result is
            ' cached on winProps like the others.
            If winProps.CFNotSet_A11I519Cfd Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            bConditionMet = winProps.CF_A11I519Cfd
        End If
        ' This check reads no question answer and comes last, so OrElse skips it whenever an
        ' earlier alternative matched.
        bConditionMet = bConditionMet OrElse (winProps.iPType = ProductTypes.ptEntrance)
        If bConditionMet Then
            '______ Static Value - F --------------------------------
            sFinalVal = "F"
            rc = rc & sFinalVal
            AddHistoryLogEntryStandardValueRule(62280, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "F")
        End If

        Return rc
    End Function

    ''''''''''''''''''''''''''''''''''''
    ' WNPC243
    ''''''''''''''''''''''''''''''''''''

    Private Function GetWindowPartIDValue_Case243(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Entry for case 243. It puts the source window, its parent wrapping and its grille app
        ' into a new BOMRule, builds a WindowInfo_WNPC243, and runs two complementary rules. The
        ' first fires when A15I431Cclp or A16I431Cclp is true, or the moulding answer is "Aluminum
        ' Capping Clip". The second fires when the answer is anything else and both conditions are
        ' false. So for stable inputs exactly one sub-rule fills rc, which starts empty.
        Dim Win As AWindow
        Dim Wrapping As MIREVELWrapping
        Dim GrilleApp As AGrilleApp
        Dim rc As String = String.Empty

        Win = SourceWindow
        Wrapping = Nothing : GrilleApp = Nothing

        Wrapping = Win.ParentWrapping
        GrilleApp = Win.Grilleapp

        ' The same oRule instance goes to every sub-rule, which overwrites its main properties
        ' step by step while keeping the window, wrapping and grille app set here.
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = Win
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrilleApp

        Dim bConditionMet As Boolean
        ' Created once per call and passed to every sub-rule, so CF_ values cached on it during
        ' this call are shared by those sub-rules.
        Dim winProps As WindowInfo_WNPC243 = New WindowInfo_WNPC243(Win)
        ' Built from the source window and assembly id, then wrapped in a new
        ' CustomBOMValueConditionParam at each custom-condition call.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(84736, 0, 0, 0, 0, 0)
        ' Lazy cache: the condition is computed only while its CFNotSet_ flag is set, and the flag
        ' is then cleared so the rule 66294 test below reuses the stored value.
        If winProps.CFNotSet_A15I431Cclp Then
            winProps.CF_A15I431Cclp = CustomCondition("A15I431Cclp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A15I431Cclp = False
        End If
        bConditionMet = winProps.CF_A15I431Cclp
        If Not bConditionMet Then
            If winProps.CFNotSet_A16I431Cclp Then
                winProps.CF_A16I431Cclp = CustomCondition("A16I431Cclp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A16I431Cclp = False
            End If
            bConditionMet = winProps.CF_A16I431Cclp
        End If
        ' OrElse means the moulding answer is read only when neither custom condition is true.
        bConditionMet = bConditionMet OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
        If bConditionMet Then
            rc = GetWindowPartIDValue_Case243_R84736(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(66294, 0, 0, 0, 0, 0)
        ' Complement of rule 84736: the answer must not be "Aluminum Capping Clip" and both custom
        ' conditions must be false. The Not CF_ steps act as AndAlso Not with short-circuiting.
        bConditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) <> "Aluminum Capping Clip")
        If bConditionMet Then
            If winProps.CFNotSet_A15I431Cclp Then
                winProps.CF_A15I431Cclp = CustomCondition("A15I431Cclp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A15I431Cclp = False
            End If
            bConditionMet = Not winProps.CF_A15I431Cclp
        End If
        If bConditionMet Then
            If winProps.CFNotSet_A16I431Cclp Then
                winProps.CF_A16I431Cclp = CustomCondition("A16I431Cclp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A16I431Cclp = False
            End If
            bConditionMet = Not winProps.CF_A16I431Cclp
        End If
        If bConditionMet Then
            rc = GetWindowPartIDValue_Case243_R66294(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' rc is empty here only if the chosen sub-rule returned it empty.
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case243_R84736(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC243, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Same split as the case 242 dispatcher. This method is also entered when a custom
        ' condition is true with a non-capping-clip answer, and such windows take the R84737
        ' branch. A capping-clip answer takes R84744.
        oRule.SetMainProperties(84737, 0, 0, 0, 0, 0)
        Dim bConditionMet As Boolean = CBool((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) <> "Aluminum Capping Clip"))
        If bConditionMet Then
            ' The returned string replaces rc, so what R84737 builds becomes the result handed
            ' back to the case 243 entry.
            rc = GetWindowPartIDValue_Case243_R84737(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(84744, 0, 0, 0, 0, 0)
        bConditionMet = CBool((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip"))
        If bConditionMet Then
            rc = GetWindowPartIDValue_Case243_R84744(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

End Class
