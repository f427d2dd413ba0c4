' Works out the text value of three window bill-of-materials instructions (cases 195, 554 and
' 959). Each case function builds its own window info object and a lookup attributes object, then
' points a BOMRule at the window, its parent wrapping and its grille. It then runs a fixed list of
' conditional rules. Each rule that matches overwrites the running value and logs a history entry
' under its rule number, so the last matching rule decides the result, and an empty string comes
' back when none match. In case 959 one rule lives in a helper that takes the current value and
' hands it back, possibly replaced; the IsSlabInTrackPoint custom condition is cached on the
' window info object through its NotSet flag.
Imports ZALDETIA.DataLayer
Imports WeltaRia
Imports WeltaRia.Utility
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKLibrary.PKUtilities


Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Chooses a finish or texture label. Series 17 gets a fixed door label. Otherwise the Color
  ''' answer maps Primed or White #141 to a label. Fiberglass door or sidelite slabs then replace
  ''' either with the texture answer's display name. Example: series 5, answer Primed, product iDTL
  ''' with a Fiberglass slab first gives "PRIMED WHITE", which the rule 60503 texture name then
  ''' overwrites.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case195(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Local Variable Declarations
    Dim sValue As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrille As WeltaRia.AGrilleApp = Nothing
    Dim sAns As String

    'Window Macro Variable Declarations
    Dim oLookupAttributes As BOMLookupRoutineAttributes
    ' oRule carries the window, wrapping and grille into every CSRuleVariableValue call below.
    oWrapping = oWindow.ParentWrapping
    oGrille = oWindow.Grilleapp

    Dim oRule As BOMRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille

    Dim sValue2 As String = String.Empty


    Dim winProps As WindowInfo_WNAIV195
    winProps = New WindowInfo_WNAIV195(SourceWindow)
    oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' The two colour rules exclude series 17, so they cannot replace this label. The fiberglass
    ' rules do not test the series, so a series 17 fiberglass door still ends with the texture
    ' name.
    If winProps.iSeriesID = 17 Then
      sValue2 = "UTILITY DOOR (26G)"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(46169, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "UTILITY DOOR (26G)")
    End If

    ' Before each rule that reads a question, SetMainProperties is called with that rule's number
    ' (matching its history entry) and case 195, so the evaluation is tagged with the rule being
    ' run.
    oRule.SetMainProperties(46170, 0, 195, 0, 0, 0)

    If winProps.iSeriesID <> 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_ColorAnswer, RuleSections.Standard, "Color / Finish", "Color")) = "Primed" Then
      sValue2 = "PRIMED WHITE"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(46170, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "PRIMED WHITE")
    End If

    oRule.SetMainProperties(46171, 0, 195, 0, 0, 0)

    If winProps.iSeriesID <> 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_ColorAnswer, RuleSections.Standard, "Color / Finish", "Color")) = "White #141" Then
      sValue2 = "POLYTEX WHITE 141"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(46171, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "POLYTEX WHITE 141")
    End If

    oRule.SetMainProperties(60503, 0, 195, 0, 0, 0)

    ' Four door product types share the same Fiberglass slab test. OrElse stops at the first
    ' clause that holds, so at most the clauses up to the matching one are evaluated.
    If (winProps.iPType = ProductTypes.iDTL AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Standard, "Unit Type", "Slab Material")) = "Fiberglass") OrElse (winProps.iPType = ProductTypes.iDTR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Standard, "Unit Type", "Slab Material")) = "Fiberglass") OrElse (winProps.iPType = ProductTypes.iMDTR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Standard, "Unit Type", "Slab Material")) = "Fiberglass") OrElse (winProps.iPType = ProductTypes.iMDTL AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Standard, "Unit Type", "Slab Material")) = "Fiberglass") Then
      sValue2 = GetWindowQuestionCurrentAnswerDisplayName(oLookupAttributes, "Door Panel", "Fiberglass Slab Texture")
      sValue = sValue2
      AddHistoryLogEntryVirtualFunctionRule(60503, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "Get Question Current Answer Display Name (Window)", "Door Panel", "Fiberglass Slab Texture")
    End If

    oRule.SetMainProperties(60504, 0, 195, 0, 0, 0)

    ' The sidelite product type iMDSF reads the sidelite texture question instead. iMDSF is not
    ' one of the four types above, so at most one of the two texture rules applies.
    If winProps.iPType = ProductTypes.iMDSF AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Standard, "Unit Type", "Slab Material")) = "Fiberglass" Then
      sValue2 = GetWindowQuestionCurrentAnswerDisplayName(oLookupAttributes, "Sidelite Panel", "Fiberglass Sidelite Texture")
      sValue = sValue2
      AddHistoryLogEntryVirtualFunctionRule(60504, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Fiberglass Sidelite Texture")

    End If

    Return sValue
  End Function


  ''' <summary>
  ''' Rounds panel height up to a standard height of 75.875, 79, 84 or 95. A custom-made slab then
  ''' replaces that with the window's actual Panel Height dimension. Example: a height of 80.5 fails
  ''' the first two bands, meets &gt; 79 and &lt;= 84, and gives "84".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case554(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Local Variable Declarations
    Dim sValue As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrille As WeltaRia.AGrilleApp = Nothing
    Dim sAns As String

    'Window Macro Variable Declarations
    Dim oLookupAttributes As BOMLookupRoutineAttributes
    oWrapping = oWindow.ParentWrapping
    oGrille = oWindow.Grilleapp

    Dim oRule As BOMRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille

    Dim sValue2 As String = String.Empty


    Dim winProps As WindowInfo_WNAIV554
    winProps = New WindowInfo_WNAIV554(SourceWindow)
    oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' The bands exclude their lower bound and include their upper one, so any height up to 95
    ' falls in exactly one band. A height of exactly 79 gives "79", and zero or any height up to
    ' 75.875 gives "75.875". Heights above 95 match no band and stay empty unless the custom slab
    ' rule applies.
    If winProps.DV1_PanelHeightValue <= 75.875 Then
      sValue2 = "75.875"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(61974, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "75.875")
    End If

    If winProps.DV1_PanelHeightValue > 75.875 AndAlso winProps.DV1_PanelHeightValue <= 79 Then
      sValue2 = "79"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(61975, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "79")
    End If

    If winProps.DV1_PanelHeightValue > 79 AndAlso winProps.DV1_PanelHeightValue <= 84 Then
      sValue2 = "84"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(61976, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "84")
    End If

    If winProps.DV1_PanelHeightValue > 84 AndAlso winProps.DV1_PanelHeightValue <= 95 Then
      sValue2 = "95"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(61977, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "95")
    End If

    ' Only the question rule needs SetMainProperties; the height bands read winProps directly.
    oRule.SetMainProperties(60285, 0, 554, 0, 0, 0)

    ' Non-iMDSF products use the door panel question and iMDSF uses the sidelite question. When
    ' the answer is Custom Made Slab, the string from GetWindowDimensionValue replaces the band
    ' value.
    If (winProps.iPType <> ProductTypes.iMDSF AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, winProps.QV3_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Standard, "Door Panel", "Custom Slab Made To Order")) = "Custom Made Slab") OrElse (winProps.iPType = ProductTypes.iMDSF AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Custom Made Slab") Then
      sValue2 = GetWindowDimensionValue(oLookupAttributes, "Panel Height")
      sValue = sValue2
      AddHistoryLogEntryVirtualFunctionRule(60285, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "Get Dimension Value (Window)", "Panel Height")
    End If

    Return sValue
  End Function


  ''' <summary>
  ''' Starts every result at "PTS". When the slab is not in track point, it hands the value to the
  ''' rule 73192 helper, which may change it to "PTO".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case959(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Local Variable Declarations
    Dim sValue As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrille As WeltaRia.AGrilleApp = Nothing
    Dim sAns As String

    'Window Macro Variable Declarations
    Dim oLookupAttributes As BOMLookupRoutineAttributes
    oWrapping = oWindow.ParentWrapping
    oGrille = oWindow.Grilleapp

    Dim oRule As BOMRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille

    Dim sValue2 As String = String.Empty


    Dim winProps As WindowInfo_WNAIV959
    winProps = New WindowInfo_WNAIV959(SourceWindow)
    oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Rule 73193 is unconditional, so each call logs and assigns "PTS" before anything else.
    If True Then
      sValue2 = "PTS"
      sValue = sValue2
      AddHistoryLogEntryStandardValueRule(73193, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "PTS")
    End If

    ' Evaluates the IsSlabInTrackPoint custom condition through CustomCondition with the lookup
    ' attributes. It then clears the NotSet flag so the helper reuses the cached result rather
    ' than evaluating it again.
    If winProps.CFNotSet_IsSlabInTrackPoint Then
      'Sub-Rule: An Instruction For Custom Conditions
      Dim lpCustomConditionParams_IsSlabInTrackPoint_Custom As CustomBOMValueConditionParam
      lpCustomConditionParams_IsSlabInTrackPoint_Custom = New CustomBOMValueConditionParam(oLookupAttributes)

      winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", lpCustomConditionParams_IsSlabInTrackPoint_Custom)
      winProps.CFNotSet_IsSlabInTrackPoint = False



    End If

    ' The current value is passed in and the helper's return value replaces it; a helper that
    ' matches nothing hands back "PTS".
    If Not winProps.CF_IsSlabInTrackPoint Then
      sValue = GetWindowInstructionValue_Case959_R86527(AssemblyID, InstructionID, sValue, oRule, winProps, oLookupAttributes)

    End If

    Return sValue
  End Function


  ''' <summary>
  ''' Applies rule 73192 to the incoming value rc. It returns rc unchanged unless the condition
  ''' holds, in which case it returns "PTO". Its own NotSet check evaluates the custom condition
  ''' only if no caller has cached it yet.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case959_R86527(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV959, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'Local Variable Declarations
    Dim sValue2 As String = String.Empty

    oRule.SetMainProperties(73192, 0, 959, 0, 0, 0)

    If winProps.CFNotSet_IsSlabInTrackPoint Then
      'Sub-Rule: An Instruction For Custom Conditions
      Dim lpCustomConditionParams_IsSlabInTrackPoint_Custom As CustomBOMValueConditionParam
      lpCustomConditionParams_IsSlabInTrackPoint_Custom = New CustomBOMValueConditionParam(oAttributes)

      winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", lpCustomConditionParams_IsSlabInTrackPoint_Custom)
      winProps.CFNotSet_IsSlabInTrackPoint = False
    End If

    ' AssemblyID 52 selects the sidelite questions and any other assembly the door questions. A
    ' moulding style counts only when its answer is neither Unanswered nor None. When called from
    ' case 959 the custom condition is already false, so the first clause holds and OrElse skips
    ' every question lookup.
    If Not winProps.CF_IsSlabInTrackPoint OrElse (AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, winProps.QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Custom Made Slab") OrElse (AssemblyID <> 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, winProps.QV4_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Standard, "Door Panel", "Custom Slab Made To Order")) = "Custom Made Slab") OrElse (AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "None") OrElse (AssemblyID <> 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV6_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Standard, "Door Panel", "Prestige Moulding Style")) <> "None" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV6_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Standard, "Door Panel", "Prestige Moulding Style")) <> "Unanswered") Then
      sValue2 = "PTO"
      rc = sValue2
      AddHistoryLogEntryStandardValueRule(73192, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueAssigned, BomHistoryTargets.BOM, "PTO")
    End If

    ' Returns either the caller's value or "PTO"; the caller must use this return value, since rc
    ' is passed ByVal.
    Return rc
  End Function


End Class
