' Works out the part number for one window under discriminator 875 by running a fixed sequence of
' glass rules and then shape rules against the window's questionnaire answers. A single BOMRule
' evaluator is built from the window, its parent wrapping and its grille app, and every rule
' reuses it after SetMainProperties retags it with that rule's number. For a Door each rule tests
' the sidelite answers; for any other type except NonCoded it tests the door-panel answers. On a
' match a rule either runs a named table lookup through CustomBOMValue or sets the literal SHP,
' and then writes a history entry. Rules run in order and each match overwrites the previous
' value, so the last matching rule decides the result, and an empty string comes back when none
' match.
Imports ZALDETIA.Foundation.Utilities
Imports SWDO = WeltaRia.Utility.DataObjects.Interfaces.SearchWindowDataObjects
Imports WeltaRia.Utility.DataObjects

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials


#Region "GetIntermediateValue Routines"


#Region "Generated Code for 875"

#Region "Generated Code for Instruction 70321 Discriminator 875 - Set Part Number to InstTableLookup496(574,575,774) if <Composite: IsDoor Equals True AND QV2_SidelitePanel_SideliteGlassFamilyAnswer Equals 'Standard Complete Line' AND QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer Equals 'Clear' AND QV4_SidelitePanel_SideliteEnergeticGlassAnswer Equals 'Clear'> OR <Composite: IsDoor Equals False AND QV6_DoorPanel_DoorGlassFamilyAnswer Equals 'Standard Complete Line' AND QV7_DoorPanel_StandardGlazingTypeAnswer Equals 'Clear' AND QV8_DoorPanel_EnergeticGlassAnswer Equals 'Clear'>"

  ''' <summary>
  ''' Returns the value for one instruction of discriminator 875. AssemblyID goes into the lookup
  ''' context and, with InstructionID, into every history entry, while the rule numbers are fixed in
  ''' the body. SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read
  ''' at once.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case875(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String

    'Dimension variables
    Dim ValueToReturn As String = String.Empty
    ' mWindow is the same object as SourceWindow; both names are used below, CodeSnippet taking
    ' SourceWindow and everything else taking mWindow.
    Dim mWindow As AWindow = SourceWindow
    Dim mWrapping As MIREVELWrapping = Nothing
    Dim mGrilleApp As AGrilleApp = Nothing

    ' Either of these may be Nothing. They are only handed to the evaluator here and are never
    ' dereferenced in this method.
    mWrapping = mWindow.ParentWrapping
    mGrilleApp = mWindow.Grilleapp

    ' One evaluator serves all eight rules below, and only its main properties change between
    ' them. Its Window, Wrapping and GrilleApp must therefore be set before the first
    ' SetMainProperties call.
    Dim BOMRuleEvaluator As New NonCS_BillOfMaterials.BOMRule()
    BOMRuleEvaluator.Window = mWindow
    BOMRuleEvaluator.Wrapping = mWrapping
    BOMRuleEvaluator.GrilleApp = mGrilleApp

    'Dimension intermediate data members
    Dim SQL_STRING_DATA As String = String.Empty

    Dim CodeSnippet As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
    ' Wraps the window to expose its product type (iPType) and the questionnaire answers the rules
    ' read; every RuleVariable below takes its value from this object.
    Dim mWindowInfoObject As WindowInfo_WNAIV875 = New WindowInfo_WNAIV875(mWindow)
    ' Reused by every rule. Each rule's first assignment sets it without reading the old value, so
    ' no result carries over from one rule into the next.
    Dim lConditionSatisfied As Boolean

    ' Built once from the original window and assembly, and passed in a fresh CustomBOMValueParam
    ' to each table lookup; the literal SHP rules never use it.
    CodeSnippet = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    'Conditions
    BOMRuleEvaluator.SetMainProperties(70321, 0, 875, 0, 0, 0)
    ' Door branch of rule 70321: the sidelite answers are consulted only when the product type is
    ' Door. AndAlso stops at the first false test, so later answers are not read once one fails.
    ' Each answer must equal the literal as a whole string, and an answer that is Nothing compares
    ' as empty in VB, so it fails instead of throwing.
    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
    lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Clear")
    ' Here the energetic glass must equal Clear exactly, whereas rule 70322 accepts any answer
    ' containing Low; Clear does not contain Low, so the two rules can never both match the same
    ' answers.
    lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")) = "Clear")
    ' The door-panel alternative is tried only when the sidelite test failed, which gives the OR
    ' of the two composites.
    If Not lConditionSatisfied Then
      ' Starts the condition again from the product type. Any type other than Door may pass here,
      ' but the next line also rejects NonCoded, so a NonCoded window never satisfies this rule.
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV7_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV7_DoorPanel_StandardGlazingTypeAnswer, RuleSections.none, "Door Panel", "Standard Glazing Type")) = "Clear")
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")) = "Clear")
    End If
    ' When neither alternative matched, ValueToReturn keeps whatever it held before, which for
    ' this first rule is the empty string.
    If lConditionSatisfied Then
      ' SQL_STRING_DATA holds only the current rule's result. Whatever CustomBOMValue returns for
      ' this lookup name replaces ValueToReturn.
      SQL_STRING_DATA = CustomBOMValue("InstTableLookup496(574,575,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(CodeSnippet))
      ValueToReturn = SQL_STRING_DATA
      ' Logs the chosen part number under rule 70321, with the lookup expression as its source;
      ' every rule in this method passes the two -1 arguments the same way.
      AddHistoryLogEntryCustomFunctionRule(70321, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "InstTableLookup496(574,575,774)")
    End If

    ' Retags the shared evaluator with rule 70322 before any of that rule's variables are read.
    ' Moving this below the condition would leave the evaluator set to 70321 while these answers
    ' are evaluated.
    BOMRuleEvaluator.SetMainProperties(70322, 0, 875, 0, 0, 0)

    ' Family and glazing tests are identical to those of 70321; only the energetic glass test
    ' differs.
    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
    lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Clear")
    ' The energetic answer is read twice. The first read rejects Nothing or empty, because IndexOf
    ' on Nothing would throw; the second looks for Low anywhere in the text, ignoring case. For
    ' example, an answer of LowE passes, while Clear fails and is left to rule 70321.
    lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

    ' Same door-panel fallback as in 70321, but with the Low substring test on the panel's
    ' energetic answer.
    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV7_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV7_DoorPanel_StandardGlazingTypeAnswer, RuleSections.none, "Door Panel", "Standard Glazing Type")) = "Clear")
      lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' Example: a Door whose sidelite answers are Standard Complete Line, Clear and LowE fails
    ' 70321 at the energetic check, matches here, and returns lookup 497 unless a shape rule
    ' matches later.
    If lConditionSatisfied Then
      ' 70321, 70322 and 80061 need glazing Clear, Clear and Satine or Sandblast, and differ on
      ' the energetic test, so for a given window at most one of the three lookups can apply.
      SQL_STRING_DATA = CustomBOMValue("InstTableLookup497(574,575,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(CodeSnippet))
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryCustomFunctionRule(70322, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "InstTableLookup497(574,575,774)")
    End If


    ' Rule 80061 accepts four alternatives, tried in this order: Door with Quick Ship, non-Door
    ' with Quick Ship, non-Door with Complete Line, and Door with Complete Line. All four require
    ' an energetic answer containing Low.
    BOMRuleEvaluator.SetMainProperties(80061, 0, 875, 0, 0, 0)
    ' First alternative: a Door whose sidelite family is Standard Quick Ship and whose glazing is
    ' Satine.
    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship")
    lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Satine")
    lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

    ' Second alternative: the same Quick Ship and Satine answers, read from the door panel of a
    ' non-Door, non-NonCoded window.
    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Standard Quick Ship")
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV7_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV7_DoorPanel_StandardGlazingTypeAnswer, RuleSections.none, "Door Panel", "Standard Glazing Type")) = "Satine")
      lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' Each fallback runs only when every earlier alternative failed and then starts again from the
    ' product type. For a Door this block is false at once, and the sidelite test comes back in
    ' the final block.
    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
      ' The glazing here is Sandblast with the Complete Line family, unlike the Satine with Quick
      ' Ship pairing above.
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV7_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV7_DoorPanel_StandardGlazingTypeAnswer, RuleSections.none, "Door Panel", "Standard Glazing Type")) = "Sandblast")
      lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV8_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV8_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' Fourth alternative: a Door with sidelite Complete Line and Sandblast. The product-type test
    ' at the head of each alternative is the only thing that stops a Door from matching on
    ' door-panel answers, and a non-Door on sidelite answers.
    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
      lConditionSatisfied = (lConditionSatisfied AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Sandblast")
      lConditionSatisfied = (lConditionSatisfied AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV4_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV4_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")).IndexOf("Low", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' Any of the four alternatives leads to lookup 568, logged under 80061.
    If lConditionSatisfied Then
      SQL_STRING_DATA = CustomBOMValue("InstTableLookup568(574,575,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(CodeSnippet))
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryCustomFunctionRule(80061, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "InstTableLookup568(574,575,774)")
    End If

    'Shape Code
    'SC = SHP for all special shape- (76810,811,812,813,814)
    BOMRuleEvaluator.SetMainProperties(76810, 0, 875, 0, 0, 0)

    ' The shape rules look only at the glass size answer, the sidelite size for a Door and the
    ' door-panel size otherwise. A rule matches when the answer contains its keyword anywhere,
    ' ignoring case, and a size that is Nothing or empty is rejected before IndexOf runs.
    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) >= 0)


    ' The non-Door fallback again excludes NonCoded, so NonCoded windows never receive SHP.
    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      ' This is the door-panel size for a non-Door window, with the same Half keyword.
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' A shape match replaces any part number a glass rule chose with the literal SHP. Example: a
    ' non-Door with Complete Line, Clear and Clear gets lookup 496 from 70321, but a panel size of
    ' Half Lite then turns the result into SHP.
    If lConditionSatisfied Then
      SQL_STRING_DATA = "SHP"
      ValueToReturn = SQL_STRING_DATA
      ' Unlike the lookup rules, this writes a standard-value history entry, with SHP as both the
      ' value and its source.
      AddHistoryLogEntryStandardValueRule(76810, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHP")
    End If


    ' Identical to 76810 apart from the keyword Round. Each of the five shape rules sets SHP, so a
    ' size such as Half Round matches two of them and still yields SHP, only with two history
    ' entries.
    BOMRuleEvaluator.SetMainProperties(76811, 0, 875, 0, 0, 0)

    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size")).IndexOf("Round", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    If lConditionSatisfied Then
      SQL_STRING_DATA = "SHP"
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryStandardValueRule(76811, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHP")
    End If


    ' Same pattern as the previous shape rules, with the keyword Scroll.
    BOMRuleEvaluator.SetMainProperties(76812, 0, 875, 0, 0, 0)

    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll", System.StringComparison.InvariantCultureIgnoreCase) >= 0)


    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size")).IndexOf("Scroll", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    If lConditionSatisfied Then
      SQL_STRING_DATA = "SHP"
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryStandardValueRule(76812, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHP")
    End If


    ' Same pattern again, with the keyword Arch.
    BOMRuleEvaluator.SetMainProperties(76813, 0, 875, 0, 0, 0)

    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0)


    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size")).IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    If lConditionSatisfied Then
      SQL_STRING_DATA = "SHP"
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryStandardValueRule(76813, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHP")
    End If

    ' Fifth and last shape rule, with the keyword Camber.
    BOMRuleEvaluator.SetMainProperties(76814, 0, 875, 0, 0, 0)
    lConditionSatisfied = (mWindowInfoObject.iPType = ProductTypes.Door AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber", System.StringComparison.InvariantCultureIgnoreCase) >= 0)

    If Not lConditionSatisfied Then
      lConditionSatisfied = (mWindowInfoObject.iPType <> ProductTypes.Door)
      lConditionSatisfied = (lConditionSatisfied AndAlso mWindowInfoObject.iPType <> ProductTypes.NonCoded AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(BOMRuleEvaluator, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.UserQuestionVariable, mWindowInfoObject.QV10_DoorPanel_GlassSizeAnswer, RuleSections.none, "Door Panel", "Glass Size")).IndexOf("Camber", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' ValueToReturn starts empty and is only ever overwritten, so the method returns the value of
    ' the last rule that matched. When no rule matched it returns the empty string, as it always
    ' does for a NonCoded window.
    If lConditionSatisfied Then
      SQL_STRING_DATA = "SHP"
      ValueToReturn = SQL_STRING_DATA
      AddHistoryLogEntryStandardValueRule(76814, ValueToReturn, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHP")
    End If


    'Derived final value for instruction, Return value (if any)
    Return ValueToReturn
  End Function

#End Region

#End Region

#End Region

End Class
