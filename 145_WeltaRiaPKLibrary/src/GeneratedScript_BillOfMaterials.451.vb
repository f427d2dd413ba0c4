' Builds the part-ID text for slider parts of window case 285 by running rules that test the
' window's answers or assembly-name conditions and append fragments to the running string rc.
' R83928 uses the screen-side and panel-setup answers to decide whether rc goes through R83929,
' R83934 or both, in that order. R83964 does likewise for R83965 and R83970, using the slider
' conditions and fixed assembly IDs. Each method takes rc by value and returns the extended
' string, so call order sets fragment order. Custom conditions are cached on winProps: a CF_ value
' is computed only while its CFNotSet_ flag is True, then the flag is cleared.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccess.Classes
Imports WeltaRia.VSA
Imports WeltaRia.PKLibrary.ScriptingLanguage
Imports WeltaRia.PKLibrary.ScriptingLanguage.Classes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Rules BillOfMaterials For Column/Field: QB17_WINDOW_Slider_ID And Table: Slider"

    ''' <summary>
    ''' Returns rc extended by up to two sub-rules. Each sub-rule's condition is an OR over six
    ''' pairs, tested in a fixed order: Screen Side, then Luma Panel Setup, then 2Plus2 Panel Setup,
    ''' each against Left and then Right. Every answer is paired with a slider assembly-name
    ''' condition. A later pair is tested only while every earlier pair has failed, so once one pair
    ''' holds, the remaining answer reads and any uncomputed custom conditions are skipped.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83928(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCondition As Boolean

        ' Points oRule at rule 83929 before the condition reads, since every CSRuleVariableValue
        ' call below is given oRule.
        oRule.SetMainProperties(83929, 0, 0, 0, 0, 0)
        ' Rule 83929 pairs a Left answer with the SliderRight condition and a Right answer with
        ' SliderLeft; rule 83934 further down uses the opposite pairing.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Left"
        If bCondition Then
            ' Computes the custom condition only on its first use for this winProps, then clears
            ' the flag so every later check in this class reuses the cached
            ' CF_DoesAssemblyNameContainSliderRight.
            If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
        End If
        ' Reached only when the first pair failed. For example, Screen Side Left with SliderRight
        ' False falls through to here, while Screen Side Right with SliderLeft True stops the
        ' chain with bCondition True.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If
        End If
        ' The panel-setup answers are consulted only after Screen Side fails both pairings, so a
        ' Screen Side match means rule 83929 never reads the panel answers.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Left"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Left"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
            End If
        End If
        ' Last fallback pair. If 2Plus2 Right with SliderLeft also fails, bCondition ends False
        ' and R83929 is skipped.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If
        End If
        ' R83929 receives and returns rc; its result is what the second rule's sub-rule extends,
        ' so both sets of fragments can appear together.
        If bCondition Then
            rc = GetWindowPartIDValue_Case285_R83929(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' The second rule is tested independently of the first result, because bCondition is
        ' reassigned from scratch. Example: Screen Side Left with both slider conditions True
        ' satisfies 83929 (Left with SliderRight) and 83934 (Left with SliderLeft), so both
        ' sub-rules append to rc.
        oRule.SetMainProperties(83934, 0, 0, 0, 0, 0)
        ' SliderLeft may already be cached from the first chain, in which case CustomCondition is
        ' not called again here.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Left"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
            End If
        End If
        ' Same order of fallbacks as the first chain, with the slider conditions swapped for each
        ' side.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Left"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Left"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Right"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainSliderRight
            End If
        End If
        If bCondition Then
            rc = GetWindowPartIDValue_Case285_R83934(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' If neither chain holds, for example when none of the three answers is Left or Right, rc
        ' is returned unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Appends, in fixed order, an interior colour code, an exterior colour code, a series prefix
    ''' and a custom value. Series 1 uses lookup tables 452 and 451 with prefix PS; series 18 uses
    ''' 453 and 487 with prefix PPS; any other series gets only the custom value. Example: series 1
    ''' with interior-row True and exterior-row False yields rc &amp; lookup452 &amp; "PS" &amp; the
    ''' GETCURRENTAINST750 result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83929(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempLookupKey As String
        Dim rcTemp As String = String.Empty
        Dim bCondition As Boolean
        sTempLookupKey = ""

        ' Rule 83927 applies to series 1 only. Because the And is built from nested Ifs, the
        ' interior-row condition is evaluated and cached only when the series matches.
        oRule.SetMainProperties(83927, 0, 0, 285, 0, 0)
        bCondition = winProps.iSeriesID = 1
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Interior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "452")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            ' Logs the whole accumulated rc, not just the looked-up fragment, with the table label
            ' as the last argument.
            Call AddHistoryLogEntryLookupTableRule(83927, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Interior Color Code")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' Rule 84052 mirrors 83927 for series 18 with table 453. Since winProps holds a single
        ' series value, at most one of the two interior rules appends.
        oRule.SetMainProperties(84052, 0, 0, 285, 0, 0)
        bCondition = winProps.iSeriesID = 18
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Interior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "453")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            Call AddHistoryLogEntryLookupTableRule(84052, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Interior Color Code Simplified")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' The exterior rules follow the interior ones, so in the result the interior colour code
        ' precedes the exterior code. The exterior-row condition has its own cache, separate from
        ' the interior one.
        oRule.SetMainProperties(83930, 0, 0, 285, 0, 0)
        bCondition = winProps.iSeriesID = 1
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Exterior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "451")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            Call AddHistoryLogEntryLookupTableRule(83930, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Exterior Color Code")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' Series 18 uses table 487 for the exterior code. In every lookup in this class, the table
        ' text passed to LookupAttribute matches the second SetLookupProperties argument.
        oRule.SetMainProperties(84053, 0, 0, 285, 0, 0)
        bCondition = winProps.iSeriesID = 18
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Exterior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "487")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            Call AddHistoryLogEntryLookupTableRule(84053, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Exterior Color Code Simplified")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' The prefix rules test only the series, not any assembly-name condition, so the prefix is
        ' appended even when neither colour lookup fired.
        bCondition = winProps.iSeriesID = 1
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "PS"
            rc = rc & rcTemp
            ' Standard-value entries pass the literal fragment as the last argument, alongside the
            ' full rc.
            Call AddHistoryLogEntryStandardValueRule(83931, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "PS")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        ' Series 18 gets PPS instead; a series matches at most one of these two prefix rules.
        bCondition = winProps.iSeriesID = 18
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "PPS"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(84051, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "PPS")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        ' Always true, so the custom value is appended for every series and is the last fragment
        ' this sub-rule adds.
        bCondition = True
        If bCondition Then
            'Action Group 1 - Begin'
            'Custom Function - Begin'
            rcTemp = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc = rc & rcTemp
            Call AddHistoryLogEntryCustomFunctionRule(83932, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "GETCURRENTAINST750")
            'Custom Function - End'
            'Action Group 1 - End'
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends, in order: the exterior colour (table 487) if the exterior-row condition holds, the
    ''' interior colour (table 453) if the interior-row condition holds, then "#MS" and the custom
    ''' value unconditionally, then the EX, IN, L and R markers. Unlike R83929, the colour lookups
    ''' here do not depend on series. Example: series 18, exterior True, interior False, Screen Side
    ''' Right and panel answers neither Left nor Right gives rc &amp; lookup487 &amp; "#MS" &amp;
    ''' custom &amp; "EX" &amp; "R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83934(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempLookupKey As String
        Dim rcTemp As String = String.Empty
        Dim bCondition As Boolean
        sTempLookupKey = ""

        oRule.SetMainProperties(83933, 0, 0, 285, 0, 0)
        ' Evaluated unconditionally, so after this block the exterior flag is False for the rest
        ' of the call.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Exterior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "487")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            Call AddHistoryLogEntryLookupTableRule(83933, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Exterior Color Code Simplified")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' The interior colour follows the exterior colour here, the reverse of R83929's order.
        oRule.SetMainProperties(83935, 0, 0, 285, 0, 0)
        ' Also unconditional, so the interior cache is filled before the IN rule below reads it.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        If bCondition Then
            'Action Group 1 - Begin'
            'Lookup Table - Begin'
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")

            ' Get the value for the lookup key
            sTempLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Actions, "Base Color", "Interior Aluminum Base Color"))
            ' Perform the lookup
            rcTemp = DataAccess.LookupAttribute(sTempLookupKey, String.Empty, String.Empty, "453")
            'Lookup Value Retrieved From Table
            rc = rc & rcTemp
            Call AddHistoryLogEntryLookupTableRule(83935, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "Slider Aluminum Interior Color Code Simplified")
            'Lookup Table - End'
            'Action Group 1 - End'
        End If

        ' Always true: "#MS" and then the custom value come right after any colour codes.
        bCondition = True
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "#MS"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(83936, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "#MS")
            'Part Number - End'
            'Action Group 1 - End'

            'Action Group 1 - Begin'
            'Custom Function - Begin'
            rcTemp = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc = rc & rcTemp
            Call AddHistoryLogEntryCustomFunctionRule(83937, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "GETCURRENTAINST750")
            'Custom Function - End'
            'Action Group 1 - End'
        End If

        ' The flag was already cleared at the exterior lookup rule above, so this block never
        ' calls CustomCondition again and only the cached value is read.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' EX is appended when the assembly name has an exterior row or, whatever the name, for
        ' series 18. OrElse skips the series test when the condition already holds.
        bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow OrElse winProps.iSeriesID = 18
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "EX"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(83941, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "EX")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        ' IN needs both series 1 and the interior-row condition, so other series never get IN even
        ' when the interior colour code was appended.
        bCondition = winProps.iSeriesID = 1
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "IN"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(83943, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "IN")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        ' L and R are independent rules over the three answers, each stopping at its first match.
        ' Conflicting answers, such as Screen Side Left and Luma Panel Setup Right, append both
        ' letters.
        oRule.SetMainProperties(83985, 0, 0, 285, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Left"
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "L"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(83985, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "L")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        ' R is tested after L, so a part matching both ends in "LR".
        oRule.SetMainProperties(83987, 0, 0, 285, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Conditions, "Screen", "Screen Side")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Conditions, "Screen", "Luma Panel Setup")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Conditions, "Screen", "2Plus2 Panel Setup")) = "Right"
        If bCondition Then
            'Action Group 1 - Begin'
            'Part Number - Begin'
            rcTemp = "R"
            rc = rc & rcTemp
            Call AddHistoryLogEntryStandardValueRule(83987, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.QuestionDefaultAnswer, BomHistoryTargets.QuestionDefaultAnswer, "R")
            'Part Number - End'
            'Action Group 1 - End'
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes rc through R83965 when the assembly name has SliderRight or AssemblyID is 172 or 174.
    ''' It then routes rc through R83970 when the name has SliderLeft or AssemblyID is 132, 171, 173
    ''' or 175. The two tests are separate, so an assembly meeting both gets R83965's fragment
    ''' followed by R83970's.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83964(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bCondition As Boolean

        ' The cache block runs before the OR, so the SliderRight custom condition is computed on
        ' first use even when AssemblyID alone would satisfy the test.
        If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
            winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
        End If
        ' Example: AssemblyID 172 with SliderRight False still passes, while AssemblyID 171 with
        ' SliderRight False fails here but passes the SliderLeft test below.
        bCondition = winProps.CF_DoesAssemblyNameContainSliderRight OrElse AssemblyID = 172 OrElse AssemblyID = 174
        If bCondition Then
            rc = GetWindowPartIDValue_Case285_R83965(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
            winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
        End If
        ' The two ID lists share no values, so both sub-rules run only when a slider condition
        ' supplies at least one of the two matches.
        bCondition = winProps.CF_DoesAssemblyNameContainSliderLeft OrElse AssemblyID = 132 OrElse AssemblyID = 171 OrElse AssemblyID = 173 OrElse AssemblyID = 175
        If bCondition Then
            rc = GetWindowPartIDValue_Case285_R83970(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' With neither slider condition nor a listed ID, rc comes back unchanged.
        Return rc
    End Function

#End Region

End Class
