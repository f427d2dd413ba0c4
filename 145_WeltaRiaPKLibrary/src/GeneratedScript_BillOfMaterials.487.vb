' Builds part-ID code strings for bill-of-materials rows for two window cases (250 and 251) by
' testing configurator answers and custom conditions one rule at a time. Each rule method starts a
' code by replacing rc with a fixed prefix. It then appends suffixes whose conditions pass,
' logging each assignment or append with the rule number and the running rc. Before each
' conditional rule, SetMainProperties is called on the shared BOMRule that every
' CSRuleVariableValue read receives. Custom conditions are computed at most once per window-info
' object through a CFNotSet flag paired with a cached CF value, and later rules reuse that value.
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.PKLibraryCommon

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Builds a color-dependent code for case 250. rc is reset to HH___, the color rules append VW,
    ''' BR and BK, and ACC is always appended last. The first assignment discards the incoming rc.
    ''' Example: Paint Color set to the A-19 brown value with the other three answers on other
    ''' colors gives HH___BRACC. If one answer is brown and another is the A-23 black value, both BR
    ''' and BK are appended, giving HH___BRBKACC.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case250_R84772(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC250, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim strReturnCode As String = String.Empty
      Dim bPassed As Boolean
      bPassed = True
      If bPassed Then
        ' The leading rule has no condition, so rc always starts as HH___. Its log entry passes 1
        ' in the seventh argument, where every appending entry in this class passes 6.
        strReturnCode = "HH___"
        rc = strReturnCode
        AddHistoryLogEntryStandardValueRule(84771, rc, AssemblyID, -1, PartID, -1, 1, 5, "HH___")
      End If
      ' The second argument here is 13, while the case 250 frame rules and the case 251 rules pass
      ' 0.
      oRule.SetMainProperties(84818, 13, 0, 250, 0, 0)
      ' Rule 84818 (VW) passes only when none of the four color answers (Paint, Exterior, Exterior
      ' Frame Stopper, Exterior Frame Paint) equals the A-19 brown value or the A-23 black value.
      ' Once any check fails, each following If keeps bPassed False, and OrElse then skips the
      ' answer read in that If.
      bPassed = Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", 1, winProps.QV5_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", 1, winProps.QV5_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-23 gentek black" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", 1, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", 1, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", 1, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, 0, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", 1, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, 0, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", 1, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, 0, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", 1, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, 0, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black" Then
        bPassed = False
      Else
        bPassed = True
      End If
      If bPassed Then
        strReturnCode = "VW"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(84818, rc, AssemblyID, -1, PartID, -1, 6, 5, "VW")
      End If
      oRule.SetMainProperties(84819, 13, 0, 250, 0, 0)
      ' Rule 84819 (BR) is an OR chain: the first color answer equal to the A-19 brown value
      ' passes it, and the later answers are not read. VW requires all four answers to differ from
      ' that value, so VW and BR are not both appended.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", 1, winProps.QV5_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", 1, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", 1, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, 0, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown")
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", 1, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, 0, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown")
      End If
      If bPassed Then
        strReturnCode = "BR"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(84819, rc, AssemblyID, -1, PartID, -1, 6, 5, "BR")
      End If
      oRule.SetMainProperties(84820, 13, 0, 250, 0, 0)
      ' Rule 84820 (BK) is the same OR chain for the A-23 black value. It does not depend on BR,
      ' so a window with one brown and one black answer gets both suffixes.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", 1, winProps.QV5_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-23 gentek black")
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", 1, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", 1, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, 0, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black")
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", 1, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, 0, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black")
      End If
      If bPassed Then
        strReturnCode = "BK"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(84820, rc, AssemblyID, -1, PartID, -1, 6, 5, "BK")
      End If
      ' Rule 84773 has no condition, so ACC ends every code this method returns.
      bPassed = True
      If bPassed Then
        strReturnCode = "ACC"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(84773, rc, AssemblyID, -1, PartID, -1, 6, 5, "ACC")
      End If
      Return rc
    End Function
    ''' <summary>
    ''' Builds the case 250 frame code. rc is reset to HH___WCSTP, then separate rules append 1, 2,
    ''' 3 and F in that order. The moulding answer, the weatherstrip and frame material answers, and
    ''' four custom conditions decide which suffixes apply. Example: moulding No Door Stopper passes
    ''' rule 1 on its second check and rule F on its second check, while rules 2 and 3 fail on the
    ''' moulding value, giving HH___WCSTP1F.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case250_R66282(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC250, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim strReturnCode As String = String.Empty
      Dim bPassed As Boolean
      bPassed = True
      If bPassed Then
        strReturnCode = "HH___WCSTP"
        rc = strReturnCode
        AddHistoryLogEntryStandardValueRule(49805, rc, AssemblyID, -1, PartID, -1, 1, 5, "HH___WCSTP")
      End If
      oRule.SetMainProperties(49832, 0, 0, 250, 0, 0)
      ' Rule 49832 (1) passes on the first true alternative. The alternatives are: moulding No
      ' Multipurpose Moulding or No Door Stopper; any of custom conditions A11I482Cas, A11I481Cas
      ' or A11I483Cas; or Magnetic Weatherstrip together with an exterior frame material other
      ' than Wood.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
      End If
      If Not bPassed Then
        ' While the CFNotSet flag is True the condition has not been computed. After the first
        ' evaluation, every later rule for the same winProps reuses the cached CF value. Because
        ' the OR chain stops at the first pass, a condition can stay uncomputed until a later rule
        ' reaches it.
        If winProps.CFNotSet_A11I482Cas Then
          winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I482Cas = False
        End If
        bPassed = winProps.CF_A11I482Cas
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I481Cas Then
          winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I481Cas = False
        End If
        bPassed = winProps.CF_A11I481Cas
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I483Cas Then
          winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I483Cas = False
        End If
        bPassed = winProps.CF_A11I483Cas
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", 1, winProps.QV9_Frame_WeatherstripAnswer, 0, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        ' Within this last alternative the weatherstrip and material checks are ANDed. A
        ' non-magnetic weatherstrip fails at once without reading the material, and Magnetic
        ' Weatherstrip with Wood also fails.
        If bPassed = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_ExteriorFrameMaterialAnswer", 1, winProps.QV10_Frame_ExteriorFrameMaterialAnswer, 0, "Frame", "Exterior Frame Material")) = "Wood" Then
          bPassed = False
        Else
          bPassed = True
        End If
      End If
      If bPassed Then
        strReturnCode = "1"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(49832, rc, AssemblyID, -1, PartID, -1, 6, 5, "1")
      End If
      oRule.SetMainProperties(49868, 0, 0, 250, 0, 0)
      ' Rule 49868 (2) needs the moulding to be PVC Multipurpose moulding and all three of
      ' A11I482Cas, A11I481Cas and A11I483Cas to be False. The If bPassed blocks stop at the first
      ' condition that is True. Rule 1 can still pass for the same window through its weatherstrip
      ' alternative, giving HH___WCSTP12.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
      If bPassed Then
        If winProps.CFNotSet_A11I482Cas Then
          winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I482Cas = False
        End If
        bPassed = Not winProps.CF_A11I482Cas
      End If
      If bPassed Then
        If winProps.CFNotSet_A11I481Cas Then
          winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I481Cas = False
        End If
        bPassed = Not winProps.CF_A11I481Cas
      End If
      If bPassed Then
        If winProps.CFNotSet_A11I483Cas Then
          winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I483Cas = False
        End If
        bPassed = Not winProps.CF_A11I483Cas
      End If
      If bPassed Then
        strReturnCode = "2"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(49868, rc, AssemblyID, -1, PartID, -1, 6, 5, "2")
      End If
      oRule.SetMainProperties(49874, 0, 0, 250, 0, 0)
      ' Rule 49874 (3) follows the same pattern as rule 2, but requires the Two Steps PVC
      ' Installation moulding with WS guard value.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
      If bPassed Then
        If winProps.CFNotSet_A11I482Cas Then
          winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I482Cas = False
        End If
        bPassed = Not winProps.CF_A11I482Cas
      End If
      If bPassed Then
        If winProps.CFNotSet_A11I481Cas Then
          winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I481Cas = False
        End If
        bPassed = Not winProps.CF_A11I481Cas
      End If
      If bPassed Then
        If winProps.CFNotSet_A11I483Cas Then
          winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I483Cas = False
        End If
        bPassed = Not winProps.CF_A11I483Cas
      End If
      If bPassed Then
        strReturnCode = "3"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(49874, rc, AssemblyID, -1, PartID, -1, 6, 5, "3")
      End If
      oRule.SetMainProperties(62288, 0, 0, 250, 0, 0)
      ' Rule 62288 (F) repeats rule 1's alternatives with two differences: Magnetic Weatherstrip
      ' passes on its own without the Wood check, and custom condition A11I521Cfd is added as a
      ' last alternative.
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I482Cas Then
          winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I482Cas = False
        End If
        bPassed = winProps.CF_A11I482Cas
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I481Cas Then
          winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I481Cas = False
        End If
        bPassed = winProps.CF_A11I481Cas
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I483Cas Then
          winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I483Cas = False
        End If
        bPassed = winProps.CF_A11I483Cas
      End If
      If Not bPassed Then
        bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", 1, winProps.QV9_Frame_WeatherstripAnswer, 0, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
      End If
      If Not bPassed Then
        If winProps.CFNotSet_A11I521Cfd Then
          winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I521Cfd = False
        End If
        bPassed = winProps.CF_A11I521Cfd
      End If
      If bPassed Then
        strReturnCode = "F"
        rc = rc & strReturnCode
        AddHistoryLogEntryStandardValueRule(62288, rc, AssemblyID, -1, PartID, -1, 6, 5, "F")
      End If
      Return rc
    End Function
    ''' <summary>
    ''' Entry point for case 251. It prepares a BOMRule bound to the window, its parent wrapping and
    ''' its grille application, plus window info and lookup attributes. It then runs the two
    ''' top-level rule groups and returns the accumulated code. strReturnCode starts empty and is
    ''' passed as rc to each group, so the second group receives the first group's result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case251(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
      Dim strReturnCode As String = String.Empty
      Dim win As WeltaRia.AWindow = SourceWindow
      Dim wrap As WeltaRia.MIREVELWrapping = Nothing
      Dim grille As WeltaRia.AGrilleApp = Nothing
      wrap = win.ParentWrapping
      grille = win.Grilleapp
      Dim oPKRule As New NonCS_BillOfMaterials.BOMRule
      oPKRule.Window = win
      oPKRule.Wrapping = wrap
      oPKRule.GrilleApp = grille
      Dim winProps As New WindowInfo_WNPC251(win)
      Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Group 84776 runs when custom condition A13I512Cclp is True or the moulding answer is
      ' Aluminum Capping Clip. The condition is evaluated first, so its cached value is ready when
      ' the second group is chosen.
      oPKRule.SetMainProperties(84776, 0, 0, 0, 0, 0)
      If winProps.CFNotSet_A13I512Cclp Then
        winProps.CF_A13I512Cclp = CustomCondition("A13I512Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A13I512Cclp = False
      End If
      If winProps.CF_A13I512Cclp OrElse (CSRuleVariableValue(oPKRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip") Then
        strReturnCode = GetWindowPartIDValue_Case251_R84776(AssemblyID, PartID, strReturnCode, oPKRule, winProps, oAttributes)
      End If
      ' The block above always clears the CFNotSet flag, so this block reuses the cached
      ' A13I512Cclp value and does not call CustomCondition again.
      If winProps.CFNotSet_A13I512Cclp Then
        winProps.CF_A13I512Cclp = CustomCondition("A13I512Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A13I512Cclp = False
      End If
      ' Group 66284 runs only when A13I512Cclp is False. When that condition is False and the
      ' moulding answer is Aluminum Capping Clip, both groups run in order.
      If Not winProps.CF_A13I512Cclp Then
        strReturnCode = GetWindowPartIDValue_Case251_R66284(AssemblyID, PartID, strReturnCode, oPKRule, winProps, oAttributes)
      End If
      Return strReturnCode
    End Function

    ''' <summary>
    ''' Routes group 84776 by the moulding answer. Any value other than Aluminum Capping Clip calls
    ''' R84777, and Aluminum Capping Clip calls R84781; the two checks are complementary tests of
    ''' the same answer. The group is also entered when A13I512Cclp alone is True, and that case
    ''' goes to the R84777 branch. If neither check passes, the incoming rc is returned as received.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case251_R84776(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC251, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      oRule.SetMainProperties(84777, 0, 0, 0, 0, 0)
      Dim bPassed As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
      If bPassed Then
        rc = GetWindowPartIDValue_Case251_R84777(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      oRule.SetMainProperties(84781, 0, 0, 0, 0, 0)
      bPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", 1, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
      If bPassed Then
        rc = GetWindowPartIDValue_Case251_R84781(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      Return rc
    End Function

    ''' <summary>
    ''' Builds HA___, then a frame PVC color code looked up from the Frame Options Color answer,
    ''' then VCLP. The incoming rc is replaced by HA___, so anything accumulated before this
    ''' sub-rule is dropped.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case251_R84777(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC251, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim strReturnCode As String = String.Empty
      Dim strLookupValue As String = String.Empty
      Dim bPassed As Boolean
      bPassed = True
      If bPassed Then
        strReturnCode = "HA___"
        rc = strReturnCode
        AddHistoryLogEntryStandardValueRule(84780, rc, AssemblyID, -1, PartID, -1, 1, 5, "HA___")
        ' The lookup rule is registered with SetLookupProperties. LookupAttribute is then queried
        ' with the same table number, 382, passed as a string.
        oRule.SetMainProperties(84778, 0, 0, 251, 0, 0)
        oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
        ' This read passes 1 as the fourth RuleVariable argument, where every standard-value
        ' comparison in this class passes 0.
        strLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", 1, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, 1, "Color / Finish", "Frame Options Color"))
        strReturnCode = DataAccess.LookupAttribute(strLookupValue, String.Empty, String.Empty, "382")
        ' The & operator treats Nothing as an empty string, so a Nothing or empty lookup result
        ' leaves rc as HA___ and then HA___VCLP after the next append.
        rc = rc & strReturnCode
        ' The lookup entry is logged with the table description in place of a code value.
        AddHistoryLogEntryLookupTableRule(84778, rc, AssemblyID, -1, PartID, -1, 6, 5, "Frame PVC Color Code (EntranceDoor)")
        strReturnCode = "VCLP"
        rc = rc & strReturnCode
        ' The VCLP append is logged under rule 84775, and no SetMainProperties call precedes it.
        AddHistoryLogEntryStandardValueRule(84775, rc, AssemblyID, -1, PartID, -1, 6, 5, "VCLP")
      End If
      Return rc
    End Function
  End Class
