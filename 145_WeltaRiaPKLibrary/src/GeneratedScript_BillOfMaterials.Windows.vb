' Computes bill-of-materials instruction values for a window as strings, with one entry method per
' case number (638, 983, 786, 787) and per-rule helpers that each entry method dispatches to. Each
' entry method builds a BOMRule bound to the window, its parent wrapping and its grille app. It
' also builds a case-specific WindowInfo object that exposes series, GPI and question answers,
' plus a lookup-attributes object, and then picks a helper from the series ID or GPI. Helpers take
' the running return code rc, may overwrite it in rule order and hand it back, so a later rule in
' the same helper wins over an earlier one. Each assignment to rc is followed by a history log
' entry that records the rule number, the resulting value and the action, and when no branch
' matches the entry method returns the empty string it started with.
Imports System.Data.OleDb
Imports System.Math
Imports WeltaRia.PKLibrary.DataAccess
Imports WeltaRia.PKLibrary.PKInterface
Imports WeltaRia.PKLibrary.Rules

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the glass type name for case 638. For any series other than 1 or 18 it is the
    ''' display name of the Glass / Glass Type answer, while series 1 and 18 defer to the
    ''' assembly-specific panel glass rules. The two series tests are exact complements, so exactly
    ''' one branch runs for every window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case638(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim strReturnCode As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        oWindow = SourceWindow
        oWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are read from the window directly, so SourceWindow has to
        ' be a real window object before this method is called.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' The rule object is passed by reference to the helpers, which reconfigure it per rule. It
        ' has to be bound to the window, wrapping and grille app before any helper evaluates a
        ' rule variable against it.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim strTempData As String = System.String.Empty
        ' winProps supplies the series ID tested below, and oAttributes ties the question lookups
        ' to this window and assembly.
        Dim winProps As New WindowInfo_WNAIV638(oWindow)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If Not (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18) Then
            strTempData = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Glass Type")
            strReturnCode = strTempData
            ' The log entry is written after rc is set, so it records the value actually returned,
            ' tagged with rule 53151 and the question section and name that produced it.
            AddHistoryLogEntryVirtualFunctionRule(53151, strReturnCode, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "Get Question Current Answer Display Name (Window)", "Glass", "Glass Type")
        End If
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            ' strReturnCode is still empty here because the first block is skipped for these
            ' series. The helper therefore starts from an empty value and returns it unchanged if
            ' the assembly is in neither of its lists.
            strReturnCode = GetWindowInstructionValue_Case638_R66762(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        Return strReturnCode
    End Function
    ''' <summary>
    ''' Picks between the exterior and interior panel glass questions by assembly ID. The two ID
    ''' lists share no value, so at most one lookup runs. For example, assembly 172 reads Exterior
    ''' Panel Glass Type, assembly 174 reads Interior Panel Glass Type, and assembly 150 leaves rc
    ''' as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case638_R66762(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV638, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (GPQA)
        '------------------------------------------------------------------------------------
        If (AssemblyID = 133 OrElse AssemblyID = 134 OrElse AssemblyID = 181 OrElse AssemblyID = 179 OrElse AssemblyID = 135 OrElse AssemblyID = 172 OrElse AssemblyID = 132 OrElse AssemblyID = 173 OrElse AssemblyID = 130 OrElse AssemblyID = 131) Then
            ' The looked-up display name replaces rc outright, even when it is empty, and rule
            ' 66760 is logged with that value.
            strTempData = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Exterior Panel Glass Type")
            rc = strTempData
            AddHistoryLogEntryVirtualFunctionRule(66760, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "Get Question Current Answer Display Name (Window)", "Glass", "Exterior Panel Glass Type")
        End If
        If (AssemblyID = 177 OrElse AssemblyID = 176 OrElse AssemblyID = 182 OrElse AssemblyID = 180 OrElse AssemblyID = 178 OrElse AssemblyID = 174 OrElse AssemblyID = 171 OrElse AssemblyID = 175 OrElse AssemblyID = 169 OrElse AssemblyID = 170) Then
            ' Same pattern as the exterior lookup, logged under rule 66761.
            strTempData = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Interior Panel Glass Type")
            rc = strTempData
            AddHistoryLogEntryVirtualFunctionRule(66761, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "Get Question Current Answer Display Name (Window)", "Glass", "Interior Panel Glass Type")
        End If

        '--------------------------------------------------------------------------------
        ' End Std Val Rule 0
        '--------------------------------------------------------------------------------

        Return rc
    End Function

    ''' <summary>
    ''' Returns a color code for case 983. Series 18 takes the backend name of the Color / Finish /
    ''' Glazing Vinyl Color answer, series 1 runs the aluminum color and paint rules, and any other
    ''' series returns an empty string. The two tests cannot both hold, so no result is overwritten
    ''' here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim strReturnCode As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        oWindow = SourceWindow
        oWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim strTempData As String = System.String.Empty
        Dim winProps As New WindowInfo_WNAIV983(oWindow)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If winProps.iSeriesID = 18 Then
            ' The backend name is read here rather than the display name used by the case 638
            ' glass lookups, so the returned text is the answer's backend form.
            strTempData = GetWindowQuestionCurrentAnswerBackendName(oAttributes, "Color / Finish", "Glazing Vinyl Color")
            strReturnCode = strTempData
            AddHistoryLogEntryVirtualFunctionRule(74264, strReturnCode, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "Get Question Current Answer Backend Name (Window)", "Color / Finish", "Glazing Vinyl Color")
        End If
        If winProps.iSeriesID = 1 Then
            ' Only series 1 reaches the rule chain, and strReturnCode is still empty when it does.
            strReturnCode = GetWindowInstructionValue_Case983_R83430(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        Return strReturnCode
    End Function
    ''' <summary>
    ''' Routes to the exterior rule set or the interior rule set by assembly ID. The two lists are
    ''' disjoint, so assembly 130 runs only the exterior rules, 169 runs only the interior ones, and
    ''' any other assembly returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83430(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (EMLX)
        '------------------------------------------------------------------------------------
        If (AssemblyID = 172 OrElse AssemblyID = 132 OrElse AssemblyID = 173 OrElse AssemblyID = 130 OrElse AssemblyID = 131) Then
            rc = GetWindowInstructionValue_Case983_R83435(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 3 (IMRM)
        '------------------------------------------------------------------------------------
        If (AssemblyID = 175 OrElse AssemblyID = 174 OrElse AssemblyID = 171 OrElse AssemblyID = 169 OrElse AssemblyID = 170) Then
            rc = GetWindowInstructionValue_Case983_R83437(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Exterior color rules, run in order against the same rc: a brown or black exterior aluminum
    ''' base color sets BLACK, a white one sets WHITE, and then an exterior or both-sides paint
    ''' answer forces BLACK regardless of base color. Example: base "White #141" with Paint
    ''' "Exterior" gives WHITE and then BLACK, so BLACK is returned. Base "White #141" with a paint
    ''' answer outside the listed three returns WHITE. A base color in neither list with an unlisted
    ''' paint answer leaves rc as received.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83435(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 2 (EMLX_L1)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83433, 0, 0, 0, 0, 0)
        ' SetMainProperties is called just before this test with rule number 83433, so oRule
        ' identifies the current rule while CSRuleVariableValue reads the answer. Each OrElse
        ' alternative re-reads the same answer, and the chain stops at the first match.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") Then
            ' The helper sets rc unconditionally, so reaching this call is the whole decision for
            ' BLACK.
            rc = GetWindowInstructionValue_Case983_R83433(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 3 (EMLX_L2)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83432, 0, 0, 0, 0, 0)
        ' oRule is re-tagged with rule 83432 before the white test. The white list and the
        ' brown/black list hold different strings, so this rule and the previous one cannot both
        ' match a single answer.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            rc = GetWindowInstructionValue_Case983_R83432(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (DRSRM)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83434, 0, 983, 0, 0, 0)
        ' Rule 83434 is set up with 983 as its third argument, unlike the two base-color rules.
        ' Because it runs last, a matching paint answer overwrites whatever the base-color rules
        ' produced.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            strTempData = "BLACK"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83434, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "BLACK")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unconditional leaf of rule 83433: it sets BLACK and logs it under 83431, a different number
    ''' from the one the caller passed to SetMainProperties.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83433(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (DRQA)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "BLACK"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83431, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "BLACK")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unconditional leaf of rule 83432: it sets WHITE and logs it under 83429.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83432(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (DRQA)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "WHITE"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83429, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "WHITE")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Interior counterpart of the exterior rules, reading the interior aluminum base color
    ''' instead: white sets WHITE, brown or black sets BLACK, and then an interior or both-sides
    ''' paint answer forces BLACK. The interior lists lack Black (A23) and White #137 (Cream), so
    ''' those answers match neither interior color rule. Example: base "Black (A23)" with a paint
    ''' answer outside the listed three returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83437(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (IMLX_L1)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83441, 0, 0, 0, 0, 0)
        ' Tagged with rule 83441 before the test; on a match the leaf helper sets WHITE.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Interior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
            rc = GetWindowInstructionValue_Case983_R83441(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (IMLX_L2)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83439, 0, 0, 0, 0, 0)
        ' Tagged with rule 83439; on a match the leaf helper sets BLACK.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.UnknownSection, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") Then
            rc = GetWindowInstructionValue_Case983_R83439(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 2 (IMLX)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(83436, 0, 983, 0, 0, 0)
        ' The paint rule accepts "Interior" where the exterior version accepts "Exterior", and
        ' both accept the two "Yes" answers. A "Yes (Exterior and Interior Same)" paint answer
        ' therefore gives BLACK for both the exterior and the interior assemblies.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnknownSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            strTempData = "BLACK"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83436, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "BLACK")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unconditional leaf: it sets WHITE, logged under 83440.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83441(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (IQA)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "WHITE"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83440, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "WHITE")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unconditional leaf: it sets BLACK, logged under 83438.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case983_R83439(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV983, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (IQA)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "BLACK"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(83438, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "BLACK")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns a grille count for case 786, chosen by the window's GPI. GPI 1 or 5 computes one
    ''' less than the custom high-value grill count, GPI 2 starts from 2 and may add that count, and
    ''' any other GPI returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case786(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim strReturnCode As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        oWindow = SourceWindow
        oWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New WindowInfo_WNAIV786(oWindow)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' GPI 1 and 5 share the subtract rule, and GPI 2 takes the add rule below; the tests are
        ' mutually exclusive, so only one helper runs.
        If winProps.iGPI = 5 OrElse winProps.iGPI = 1 Then
            strReturnCode = GetWindowInstructionValue_Case786_R67584(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        If winProps.iGPI = 2 Then
            strReturnCode = GetWindowInstructionValue_Case786_R67592(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        Return strReturnCode
    End Function
    ''' <summary>
    ''' Takes the value of the custom function GetGrillNumberHighValue and subtracts 1 from it.
    ''' Example: a custom result of "4" is accepted as 4, 4 - 1 = 3, and rc becomes SingleToString
    ''' of 3.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case786_R67584(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV786, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty
        Dim dBaseValue As Single = 0
        Dim dSubtractValue As Single = 0

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (GRNH)
        '------------------------------------------------------------------------------------
        If (True) Then
            ' The custom result becomes rc directly and is logged before the subtraction, so the
            ' history shows both the initial value and the adjusted one.
            strTempData = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(oAttributes))
            rc = strTempData
            AddHistoryLogEntryCustomFunctionRule(67583, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "GetGrillNumberHighValue")

            '------------------------------------------------------------------------------------
            ' The following code implements logic for Calculated Value Rule 0 (CMARM)
            '------------------------------------------------------------------------------------

            strTempData = "1"
            ' Only a value that FormatAsSingle accepts is adjusted. A non-empty rc that it rejects
            ' passes through unchanged, and an empty rc is replaced by m_sError filled with the
            ' rule number and "subtract from". If the operand "1" were rejected, rc would become
            ' the operand text itself.
            If FormatAsSingle(rc, dBaseValue) Then
                If FormatAsSingle(strTempData, dSubtractValue) Then
                    dBaseValue = dBaseValue - dSubtractValue
                    rc = SingleToString(dBaseValue)
                Else
                    rc = strTempData
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "67585", "subtract from")
            End If
            ' The entry is logged with the Subtract action whichever branch ran, so it records
            ' whatever rc ended up holding.
            AddHistoryLogEntryStandardValueRule(67585, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Starts rc at 2 and, when the vertical bars answer is "Left &amp; Right", adds the custom
    ''' high-value grill count. Example: a count of "3" gives 2 + 3 = 5, and any other vertical bars
    ''' answer returns "2".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case786_R67592(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV786, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty
        Dim dBaseValue As Single = 0
        Dim dSubtractValue As Single = 0

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (VFAW)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "2"
            ' The fixed starting value is logged as Initialized before the conditional addition,
            ' so the history shows both steps separately.
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(67591, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "2")
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Calculated Value Rule 0 (GPQA)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(67594, 0, 786, 0, 0, 0)
        ' Rule 67594 is set on oRule before the answer lookup, with 786 as its third argument.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV1_GPQA_VerticalBarsAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV1_GPQA_VerticalBarsAnswer, RuleSections.UnknownSection, "GPQA", "Vertical Bars")) = "Left & Right") Then
            strTempData = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(oAttributes))
            ' Same guard as the subtract rules, but adding. rc holds "2" from the rule above when
            ' this runs, and if the custom result is not accepted, rc becomes that result's text
            ' instead of a sum.
            If FormatAsSingle(rc, dBaseValue) Then
                If FormatAsSingle(strTempData, dSubtractValue) Then
                    dBaseValue = dBaseValue + dSubtractValue
                    rc = SingleToString(dBaseValue)
                Else
                    rc = strTempData
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "67594", "add to")
            End If
            ' Logged with the Add action and the custom function name as the source of the
            ' operand.
            AddHistoryLogEntryCustomFunctionRule(67594, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "GetGrillNumberHighValue")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Mirrors case 786 in the horizontal direction. GPI 1 or 5 gives the custom wide-value grill
    ''' count minus 1, GPI 2 starts at 2 and may add a custom value, and any other GPI returns an
    ''' empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case787(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim strReturnCode As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        oWindow = SourceWindow
        oWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New WindowInfo_WNAIV787(oWindow)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The GPI tests are the same as in case 786, only written in a different order, so the
        ' dispatch is identical.
        If winProps.iGPI = 1 OrElse winProps.iGPI = 5 Then
            strReturnCode = GetWindowInstructionValue_Case787_R67588(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        If winProps.iGPI = 2 Then
            strReturnCode = GetWindowInstructionValue_Case787_R67590(AssemblyID, InstructionID, strReturnCode, oRule, winProps, oAttributes)
        End If
        Return strReturnCode
    End Function
    ''' <summary>
    ''' Takes GetGrillNumberWideValue and subtracts 1, logging rule 67586 for the initial value and
    ''' 67587 for the subtraction. Example: "5" becomes SingleToString of 4, while an empty custom
    ''' result becomes m_sError filled with 67587 and "subtract from".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case787_R67588(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV787, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty
        Dim dBaseValue As Single = 0
        Dim dSubtractValue As Single = 0

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 0 (GRNW)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = CustomBOMValue("GetGrillNumberWideValue", New CustomBOMValueParam(oAttributes))
            rc = strTempData
            AddHistoryLogEntryCustomFunctionRule(67586, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "GetGrillNumberWideValue")

            '------------------------------------------------------------------------------------
            ' The following code implements logic for Calculated Value Rule 0 (CMFRM)
            '------------------------------------------------------------------------------------

            strTempData = "1"
            ' rc is checked before the operand, so an rc that FormatAsSingle rejects is never
            ' combined with the operand and is either kept or, when empty, replaced by the error
            ' text.
            If FormatAsSingle(rc, dBaseValue) Then
                If FormatAsSingle(strTempData, dSubtractValue) Then
                    dBaseValue = dBaseValue - dSubtractValue
                    rc = SingleToString(dBaseValue)
                Else
                    rc = strTempData
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "67587", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(67587, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Starts rc at 2 and, when the horizontal bars answer is "Top &amp; Bottom", adds the value of
    ''' the custom function GetGrillSupportWide. This function is distinct from the
    ''' GetGrillNumberWideValue used under GPI 1 and 5. Example: a result of "2" gives 2 + 2 = 4.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case787_R67590(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV787, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strTempData As String = System.String.Empty
        Dim dBaseValue As Single = 0
        Dim dSubtractValue As Single = 0

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Standard Value Rule 1 (HFAW)
        '------------------------------------------------------------------------------------
        If (True) Then
            strTempData = "2"
            rc = strTempData
            AddHistoryLogEntryStandardValueRule(67593, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Initialized, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "2")
        End If

        '------------------------------------------------------------------------------------
        ' The following code implements logic for Calculated Value Rule 0 (GPQA)
        '------------------------------------------------------------------------------------
        oRule.SetMainProperties(67589, 0, 787, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV1_GPQA_HorizontalBarsAnswer", RuleVariableTypes.AnswerNonTextDisplayName, winProps.QV1_GPQA_HorizontalBarsAnswer, RuleSections.UnknownSection, "GPQA", "Horizontal Bars")) = "Top & Bottom") Then
            ' The custom value is fetched only after the answer test passes, so for any other
            ' answer the function is not called and rc stays "2".
            strTempData = CustomBOMValue("GetGrillSupportWide", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, dBaseValue) Then
                If FormatAsSingle(strTempData, dSubtractValue) Then
                    dBaseValue = dBaseValue + dSubtractValue
                    rc = SingleToString(dBaseValue)
                Else
                    rc = strTempData
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "67589", "add to")
            End If
            AddHistoryLogEntryCustomFunctionRule(67589, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.ReturnCode, "GetGrillSupportWide")
        End If
        Return rc
    End Function

End Class
