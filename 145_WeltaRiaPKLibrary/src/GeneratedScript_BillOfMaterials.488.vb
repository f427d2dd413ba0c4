' Builds bill-of-materials item-code strings for two window types, numbered 251 and 252 in the
' rule properties. Each routine starts from a fixed prefix and appends one fragment for each rule
' whose condition holds, then returns the finished string. Before its tests, each rule points
' oRule at its rule id with SetMainProperties. The tests read window answers through
' CSRuleVariableValue or use custom conditions that are evaluated once and cached on winProps.
' Every fragment written is logged with AddHistoryLogEntryStandardValueRule or
' AddHistoryLogEntryLookupTableRule, carrying the string as built so far. Block order fixes
' fragment order, so reordering blocks changes the resulting code.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials

  Inherits NonCS_BillOfMaterials


#Region "Event Procedures"

#Region "Start of BillOfMaterials Specific Functions"

  ''' <summary>
  ''' Produces the item code for rule 84781 of case 251. It discards the incoming rc, starts from
  ''' "HH___", appends color fragments chosen from four color answers, and always ends with "ACC".
  ''' For example, Paint Color 'A-19 gentek commercial brown' with Exterior Color 'A-23 gentek
  ''' black' fails VW on its first comparison, matches BR on paint color and matches BK on exterior
  ''' color, giving "HH___BRBKACC". With neither color in any answer, the result is "HH___VWACC".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case251_R84781(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC251, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    Dim internalValue As String = String.Empty
    Dim trueCase As Boolean
    trueCase = True
    If trueCase Then
      internalValue = "HH___"
      ' Assignment replaces rather than appends, so whatever the caller passed in rc is dropped;
      ' this is why the entry is logged as Edit while all later entries are Add.
      rc = internalValue
      AddHistoryLogEntryStandardValueRule(84779, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Edit, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "HH___")
    End If

    ' Called before each rule's tests so that the answer reads and the history entry that follow
    ' belong to this rule id; the fourth argument matches the window case, 251.
    oRule.SetMainProperties(84821, 13, 0, 251, 0, 0)
    'Component:  WNVAA - (WNVA0 001) VINYL A-52 ACCESSORIES 
    'Option ACC Base3
    'Property 'Color / Finish/Paint Color' Not Values 'A-19 gentek commercial brown' OR 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Color' Not Values 'A-19 gentek commercial brown' OR 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Frame Stopper Color' Not Values 'A-19 gentek commercial brown' OR 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Frame Paint Colors' Not Values 'A-19 gentek commercial brown' OR 'A-23 gentek black'
    trueCase = Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListValue, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" )
    ' VW needs all eight comparisons to differ from brown and black. AndAlso stops reading answers
    ' at the first failure, so one brown or black answer in any of the four properties suppresses
    ' VW.
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListValue, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListValue, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListValue, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.ListValue, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-19 gentek commercial brown" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.ListValue, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-23 gentek black" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.ListValue, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-19 gentek commercial brown" )
    trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.ListValue, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-23 gentek black" )
    If trueCase Then
      internalValue = "VW"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(84821, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "VW")
    End If

    ' BR and BK each use OrElse across the four properties. A window mixing brown and black
    ' answers therefore gets both fragments, BR first. VW can never be added together with either,
    ' because its test is their exact negation.
    oRule.SetMainProperties(84822, 13, 0, 251, 0, 0)
    'CAMPO BR:  WNVAA - (WNVA0 001) VINYL A-52 ACCESSORIES 
    'Option ACC Base1
    'Property 'Color / Finish/Paint Color' Values 'A-19 gentek commercial brown'
    'Property 'Color / Finish/Exterior Color' Values 'A-19 gentek commercial brown'
    'Property 'Color / Finish/Exterior Frame Stopper Color' Values 'A-19 gentek commercial brown'
    'Property 'Color / Finish/Exterior Frame Paint Colors' Values 'A-19 gentek commercial brown'
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListValue, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListValue, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.ListValue, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.ListValue, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown" )
    If trueCase Then
      internalValue = "BR"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(84822, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "BR")
    End If

    oRule.SetMainProperties(84823, 13, 0, 251, 0, 0)
    'CAMPO BK:  WNVAA - (WNVA0 001) VINYL A-52 ACCESSORIES 
    'Option ACC Base2
    'Property 'Color / Finish/Paint Color' Values 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Color' Values 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Frame Stopper Color' Values 'A-23 gentek black'
    'Property 'Color / Finish/Exterior Frame Paint Colors' Values 'A-23 gentek black'
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListValue, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListValue, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.ListValue, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.ListValue, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black" )
    If trueCase Then
      internalValue = "BK"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(84823, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "BK")
    End If

    ' Unconditional suffix, logged under its own rule id 84782 rather than one of the three color
    ' rules.
    trueCase = True
    If trueCase Then
      internalValue = "ACC"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(84782, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "ACC")
    End If

    ' rc was received ByVal, so the caller sees the built code only through this return value.
    Return rc
  End Function

  ''' <summary>
  ''' Produces the item code for rule 66284 of case 251, starting from "HH___WCSTP" and appending
  ''' "1", "2", "3" and "F" in that order as their conditions hold. Options 2 and 3 need different
  ''' moulding answers, so at most one of them applies, and option 1 and F share most of their
  ''' alternatives. For example, the moulding answer 'No Door Stopper' satisfies option 1 and F at
  ''' their first tests, with no custom condition evaluated, giving "HH___WCSTP1F".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case251_R66284(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC251, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    Dim internalValue As String = String.Empty
    Dim trueCase As Boolean
    trueCase = True
    If trueCase Then
      internalValue = "HH___WCSTP"
      rc = internalValue
      AddHistoryLogEntryStandardValueRule(49806, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Edit, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "HH___WCSTP")
    End If

    oRule.SetMainProperties(49837, 0, 0, 251, 0, 0)
    'Component:  WNPC144 - FIBER GLASS DOOR STOPPER 1 3/4"x24" 
    'Option 1 Base4
    'Property 'Frame/PVC Multipurpose moulding' Values 'No Multipurpose Moulding' OR 'No Door Stopper' OR Custom Condition ' Case A11I482Cas ' OR Custom Condition ' Case A11I481Cas ' OR Custom Condition ' Case A11I483Cas ' OR 'Frame/Weatherstrip' Value 'Magnetic Weatherstrip' AND Not 'Frame/Exterior Frame Material' Value 'Wood'
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding" )
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" )
    ' CustomCondition runs only while the CFNotSet flag is still set. The flag is then cleared and
    ' the CF field keeps the result, so later options in this routine reuse it without evaluating
    ' it again. Each block runs only while trueCase is still false, which gives OrElse behaviour
    ' across the blocks.
    If Not trueCase Then
      If winProps.CFNotSet_A11I482Cas Then
        winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I482Cas = False
      End If
      trueCase = winProps.CF_A11I482Cas
    End If
    If Not trueCase Then
      If winProps.CFNotSet_A11I481Cas Then
        winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I481Cas = False
      End If
      trueCase = winProps.CF_A11I481Cas
    End If
    If Not trueCase Then
      If winProps.CFNotSet_A11I483Cas Then
        winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I483Cas = False
      End If
      trueCase = winProps.CF_A11I483Cas
    End If
    If Not trueCase Then
      ' Reached only when every earlier alternative failed. Option 1 therefore holds for any
      ' moulding or custom-condition match, or for magnetic weatherstrip on a frame whose exterior
      ' material is not 'Wood'.
      trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", RuleVariableTypes.ListValue, winProps.QV9_Frame_WeatherstripAnswer, RuleSections.ColorFinish, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" )
      trueCase = trueCase AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.ListValue, winProps.QV10_Frame_ExteriorFrameMaterialAnswer, RuleSections.ColorFinish, "Frame", "Exterior Frame Material")) <> "Wood" )
    End If
    If trueCase Then
      internalValue = "1"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(49837, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "1")
    End If

    oRule.SetMainProperties(49880, 0, 0, 251, 0, 0)
    'Component:  WNPC144 - FIBER GLASS DOOR STOPPER 1 3/4"x24" 
    'Option 2 Base4
    'Property 'Frame/PVC Multipurpose moulding' Values 'PVC Multipurpose moulding'
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding" )
    ' Option 2 needs the 'PVC Multipurpose moulding' answer and all three custom conditions false.
    ' Each block runs only while trueCase is still true, so the chain acts as AndAlso Not and
    ' stops evaluating at the first condition that holds.
    If trueCase Then
      If winProps.CFNotSet_A11I482Cas Then
        winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I482Cas = False
      End If
      trueCase = Not winProps.CF_A11I482Cas
    End If
    If trueCase Then
      If winProps.CFNotSet_A11I481Cas Then
        winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I481Cas = False
      End If
      trueCase = Not winProps.CF_A11I481Cas
    End If
    If trueCase Then
      If winProps.CFNotSet_A11I483Cas Then
        winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I483Cas = False
      End If
      trueCase = Not winProps.CF_A11I483Cas
    End If
    If trueCase Then
      internalValue = "2"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(49880, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "2")
    End If

    oRule.SetMainProperties(49877, 0, 0, 251, 0, 0)
    'Component:  WNPC144 - FIBER GLASS DOOR STOPPER 1 3/4"x24" 
    'Option 3 Base4
    'Property 'Frame/PVC Multipurpose moulding' Values 'Two Steps PVC Installation moulding with WS guard'
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard" )
    ' Uses the same all-false custom-condition chain as option 2; because the moulding answer
    ' cannot equal both values, "2" and "3" never appear together.
    If trueCase Then
      If winProps.CFNotSet_A11I482Cas Then
        winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I482Cas = False
      End If
      trueCase = Not winProps.CF_A11I482Cas
    End If
    If trueCase Then
      If winProps.CFNotSet_A11I481Cas Then
        winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I481Cas = False
      End If
      trueCase = Not winProps.CF_A11I481Cas
    End If
    If trueCase Then
      If winProps.CFNotSet_A11I483Cas Then
        winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I483Cas = False
      End If
      trueCase = Not winProps.CF_A11I483Cas
    End If
    If trueCase Then
      internalValue = "3"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(49877, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "3")
    End If

    oRule.SetMainProperties(62290, 0, 0, 251, 0, 0)
    'Component:  00000 - GLUE 145A 0.5L -  
    'Option F Base4
    'Property 'Frame/PVC Multipurpose moulding' Values 'No Multipurpose Moulding' OR 'No Door Stopper' OR Custom Condition ' Case A11I482Cas ' OR Custom Condition ' Case A11I481Cas ' OR Custom Condition ' Case A11I483Cas ' OR 'Frame/Weatherstrip' Value 'Magnetic Weatherstrip' OR Custom Condition ' Case A11I522Cfd '
    trueCase = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding" )
    ' The first five alternatives mirror option 1 exactly and share its cached custom-condition
    ' results.
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.ColorFinish, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" )
    If Not trueCase Then
      If winProps.CFNotSet_A11I482Cas Then
        winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I482Cas = False
      End If
      trueCase = winProps.CF_A11I482Cas
    End If
    If Not trueCase Then
      If winProps.CFNotSet_A11I481Cas Then
        winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I481Cas = False
      End If
      trueCase = winProps.CF_A11I481Cas
    End If
    If Not trueCase Then
      If winProps.CFNotSet_A11I483Cas Then
        winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I483Cas = False
      End If
      trueCase = winProps.CF_A11I483Cas
    End If
    ' Unlike option 1, the magnetic weatherstrip test here has no frame-material check. For
    ' example, a 'Wood' frame with magnetic weatherstrip and no other match gets "F" without "1".
    trueCase = trueCase OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", RuleVariableTypes.ListValue, winProps.QV9_Frame_WeatherstripAnswer, RuleSections.ColorFinish, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" )
    ' A11I522Cfd is the last fallback and is evaluated only when none of the earlier alternatives
    ' held.
    If Not trueCase Then
      If winProps.CFNotSet_A11I522Cfd Then
        winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I522Cfd = False
      End If
      trueCase = winProps.CF_A11I522Cfd
    End If
    If trueCase Then
      internalValue = "F"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(62290, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "F")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Builds the case 252 item code from the source window alone. It assembles its own BOMRule,
  ''' window info and lookup attributes, then appends to "HA___" a color code from a lookup table,
  ''' optional "CF", "C" and "M" flags, and a fixed "WS". For example, with AcI494Cfx and AcI494Cmag
  ''' true and AcI494Ccomp false, the result is "HA___", then the Frame Options Color lookup result,
  ''' then "CFMWS".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case252(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim rc As String
    rc = String.Empty
    Dim oWindow As AWindow
    oWindow = SourceWindow

    Dim oWrapping As MIREVELWrapping
    oWrapping = Nothing
    Dim oAppGrille As AGrilleApp
    oAppGrille = Nothing
    ' The wrapping and grille application are attached to oRule together with the window before
    ' any rule reads it.
    oWrapping = oWindow.ParentWrapping
    oAppGrille = oWindow.Grilleapp
    Dim oRule As BOMRule
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oAppGrille

    Dim qv2_frame_weatherstripcolorAnswerLookupValue As String
    Dim internalValue As String = String.Empty
    qv2_frame_weatherstripcolorAnswerLookupValue = ""
    Dim trueCase As Boolean
    ' Custom conditions below are cached on this winProps through its CFNotSet and CF field pairs.
    Dim winProps As New WindowInfo_WNPC252(oWindow)

    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    trueCase = True
    If trueCase Then
      internalValue = "HA___"
      rc = internalValue
      AddHistoryLogEntryStandardValueRule(50120, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Edit, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "HA___")
    End If

    oRule.SetMainProperties(50123, 0, 0, 252, 0, 0)
    'Component:  000000 - FRAME WEATHER STRIP COLOR CODE 
    'Option  Base22
    'Property '' Values '' AND Not Custom Condition ' Case AcI494Cfx '
    If winProps.CFNotSet_AcI494Cfx Then
      winProps.CF_AcI494Cfx = CustomCondition("AcI494Cfx", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI494Cfx = False
    End If

    ' Rules 50123 and 50126 test the same cached AcI494Cfx with opposite senses, so exactly one of
    ' the two lookups appends a fragment.
    trueCase = (Not winProps.CF_AcI494Cfx)
    If trueCase Then
      oRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW" )
      qv2_frame_weatherstripcolorAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.ListValue, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Frame, "Frame", "Weatherstrip Color"))
      ' Maps the window's Weatherstrip Color answer through lookup 462. DirectCast requires this
      ' object to be a VSAPKLibrary at run time and otherwise throws InvalidCastException.
      internalValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(qv2_frame_weatherstripcolorAnswerLookupValue, "", "", "462")
      rc = rc & internalValue
      ' Lookup rules are logged with the table name rather than the returned fragment.
      AddHistoryLogEntryLookupTableRule(50123, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "Frame WeatherStrip Color Code NEW")

    End If

    oRule.SetMainProperties(50126, 0, 0, 252, 0, 0)
    'Component:  000000 - FRAME PVC COLOR CODE (ENTRANCEDOOR) 
    'LookupTable ItemCode='<13>Q'   v1.2.2008.1002
    'Lookup: NAME ====> Frame PVC Color Code (EntranceDoor)
    'Lookup: SEARCH ====> 4.6
    'Lookup: RETURN ====> 3.8
    '
    'GetAllLookupItemCodes('Frame PVC Color Code (EntranceDoor)','4.6',3.8,AssemblyID)
    ' Option  Base22
    'Property '' Values '' AND Custom Condition ' Case AcI494Cfx '
    If winProps.CFNotSet_AcI494Cfx Then
      ' Normally skipped, because the previous rule already evaluated AcI494Cfx and cleared its
      ' flag; the guard still makes this rule evaluate the condition itself if run on its own.
      winProps.CF_AcI494Cfx = CustomCondition("AcI494Cfx", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI494Cfx = False
    End If

    trueCase = winProps.CF_AcI494Cfx
    If trueCase Then
      oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)" )
      ' The same local variable now holds the Frame Options Color answer, which is then mapped
      ' through lookup 382.
      qv2_frame_weatherstripcolorAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.ListValue, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Frame, "Color / Finish", "Frame Options Color"))
      internalValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(qv2_frame_weatherstripcolorAnswerLookupValue, "", "", "382")
      rc = rc & internalValue
      AddHistoryLogEntryLookupTableRule(50126, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "Frame PVC Color Code (EntranceDoor)")

    End If

    If winProps.CFNotSet_AcI494Cfx Then
      winProps.CF_AcI494Cfx = CustomCondition("AcI494Cfx", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI494Cfx = False
    End If

    ' CF follows the same cached AcI494Cfx result, so it appears exactly when the Frame PVC color
    ' lookup supplied the color code.
    trueCase = winProps.CF_AcI494Cfx
    If trueCase Then
      internalValue = "CF"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(50132, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "CF")
    End If

    If winProps.CFNotSet_AcI494Ccomp Then
      winProps.CF_AcI494Ccomp = CustomCondition("AcI494Ccomp", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI494Ccomp = False
    End If

    ' AcI494Ccomp and AcI494Cmag are independent conditions, each evaluated once here, so either,
    ' both or neither of "C" and "M" may be appended.
    trueCase = winProps.CF_AcI494Ccomp
    If trueCase Then
      internalValue = "C"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(50135, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "C")
    End If

    If winProps.CFNotSet_AcI494Cmag Then
      winProps.CF_AcI494Cmag = CustomCondition("AcI494Cmag", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI494Cmag = False
    End If

    trueCase = winProps.CF_AcI494Cmag
    If trueCase Then
      internalValue = "M"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(50136, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "M")
    End If

    trueCase = True
    If trueCase Then
      ' Unconditional, so every code from this routine ends in "WS" after any optional flags.
      internalValue = "WS"
      rc = rc & internalValue
      AddHistoryLogEntryStandardValueRule(50137, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.AssemblyHeaderPartComponentInsert_ItemCodePart, "WS")
    End If

    Return rc

  End Function

#End Region


#End Region

End Class
