' Each function here turns one window part into a part code string for the bill of materials. The
' case functions build a BOMRule bound to the window's wrapping and grille app. Where rules need
' question answers they also create a WindowInfo object and one set of lookup attributes, then run
' rules in a fixed order. Each rule that fires overwrites the running result and writes a history
' entry, so the last firing rule decides the returned code. Larger rule groups go to _R helpers
' that take the same rule, window info and attributes and return the updated code.
Partial Public Class GeneratedScript_BillOfMaterials
 Inherits NonCS_BillOfMaterials

 ''' <summary>
 ''' Runs eight rule groups in order against one window; each can replace the code left by an
 ''' earlier one. If none fires, the result is String.Empty.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case216](ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String
  Dim sRetcode As String = String.Empty
  Dim oSourceWindow As AWindow = SourceWindow
  Dim oWrapping As MIREVELWrapping = Nothing
  Dim oGrilleApp As AGrilleApp = Nothing
  oWrapping = oSourceWindow.ParentWrapping
  oGrilleApp = oSourceWindow.Grilleapp
  Dim oRule As New BOMRule()
  oRule.Window = oSourceWindow
  oRule.Wrapping = oWrapping
  oRule.GrilleApp = oGrilleApp
  Dim rst As String = String.Empty
  Dim bDoTransform As Boolean
  ' Created once and passed into both helpers. The condition results it caches are therefore
  ' evaluated at most once per call of this function, even when several rules read them.
  Dim winProps As New WindowInfo_WNPC216(oSourceWindow)

  ' One attribute set serves every CustomCondition and CustomBOMValue call below, including those
  ' inside the helpers.
  Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


  ' Lazy cache: the named condition is evaluated only while its NotSet flag is True. The flag is
  ' then cleared, so later reads, such as the one in the R81335 helper, reuse the stored result.
  If winProps.CFNotSet_IsGlassMouldingShaped Then
   winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
   winProps.CFNotSet_IsGlassMouldingShaped = False
  End If
  bDoTransform = winProps.CF_IsGlassMouldingShaped
  ' The Trackpoint condition is only evaluated when the shape condition is true. A shaped moulding
  ' in Trackpoint therefore ends with bDoTransform False, and the supplier rule is skipped.
  If bDoTransform Then
   If winProps.CFNotSet_IsGlassMouldingInTrackpoint Then
    winProps.CF_IsGlassMouldingInTrackpoint = CustomCondition("IsGlassMouldingInTrackpoint", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_IsGlassMouldingInTrackpoint = False
   End If
   bDoTransform = Not (winProps.CF_IsGlassMouldingInTrackpoint)
  End If


  ' The supplier code comes from the named custom function, so this rule can set any value that
  ' function returns, including an empty one.
  If bDoTransform Then
   rst = CustomBOMValue("GetGlassMouldingSupplier", New CustomBOMValueParam(oAttributes))
   sRetcode = rst
   ' Every firing rule logs its own entry. A code that a later rule overwrites still shows up in
   ' the history.
   AddHistoryLogEntryCustomFunctionRule(49170, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "GetGlassMouldingSupplier")
  End If
  ' The shared oRule is re-pointed at rule 49226 before its question checks run. Each later rule
  ' makes the same call with its own number, so the checks run under that rule's ID.
  oRule.SetMainProperties(49226, , , 216)
  ' Exact string match on the door panel answer, with the sidelite answer tried only if the door
  ' answer does not match. Either one matching selects the aluminium moulding code.
  bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext"
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext"
  If bDoTransform Then
   rst = "AluminumMoulding_PTO"
   sRetcode = rst
   AddHistoryLogEntryStandardValueRule(49226, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "AluminumMoulding_PTO")
  End If
  oRule.SetMainProperties(65067, , , 216)
  bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Craftsman Flat"
  ' Both alternatives read the door panel Glass Moulding answer. The sidelite answer plays no part
  ' in this rule. The doubled quote in the literal is a single " character in the compared text.
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)"
  If bDoTransform Then
   rst = "Masonite_PTO"
   sRetcode = rst
   AddHistoryLogEntryStandardValueRule(65067, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "Masonite_PTO")
  End If


  ' The same lazy-cache pattern as above. When the stored condition is true, the R81335 helper
  ' decides whether this rule group changes the code.
  If winProps.CFNotSet_InstTableLookup528574575909 Then
   winProps.CF_InstTableLookup528574575909 = CustomCondition("InstTableLookup528(574,575,909)", New CustomBOMValueConditionParam(oAttributes))
   winProps.CFNotSet_InstTableLookup528574575909 = False
  End If
  bDoTransform = winProps.CF_InstTableLookup528574575909
  If bDoTransform Then
   ' The current code goes in and comes back either unchanged or replaced, so the rule order is
   ' preserved across the helper call.
   sRetcode = GetWindowPartIDValue_Case216_R81335(AssemblyID, PartID, sRetcode, oRule, winProps, oAttributes)
  End If
  ' Rule 68652 is set up with only its ID. The helper it guards calls SetMainProperties again for
  ' its own rules.
  oRule.SetMainProperties(68652)
  ' The guard that follows fires when the Glass Size answer contains Round, OVAL, Scroll, Half,
  ' Camber or Arch, in any letter case. The first six checks cover non-TrackPoint products and the
  ' last six cover TrackPoint. For example, an answer of "half arch" matches at the Half check,
  ' whatever the product type. IsNullOrEmpty is checked first so that IndexOf is never called on a
  ' Nothing answer.
  bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0
  ' Only when a shape keyword matched does the R68652 helper run its two rules.
  If bDoTransform Then
   sRetcode = GetWindowPartIDValue_Case216_R68652(AssemblyID, PartID, sRetcode, oRule, winProps, oAttributes)
  End If
  ' Runs last, so a match here overrides every earlier result. For example, a "Craftsman Flat"
  ' door moulding first gets Masonite_PTO and then becomes Novatech_PTO if the sidelite answer is
  ' "Stainable Woodgrain Glass Moulding".
  oRule.SetMainProperties(60575, , , 216)
  ' Five exact-match alternatives are tried in turn. The first true one stops the chain, because
  ' each later line runs only while bDoTransform is still False.
  bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Woodgrain Finish Resin Glass Moulding"
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int"
  If Not bDoTransform Then bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int"
  If bDoTransform Then
   rst = "Novatech_PTO"
   sRetcode = rst
   AddHistoryLogEntryStandardValueRule(60575, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "Novatech_PTO")
  End If
  ' The result is whatever the last firing rule set, or String.Empty when no rule fired.
  Return sRetcode
 End Function

 ''' <summary>
 ''' Receives the running code as rc and returns it unchanged unless its single rule fires. oRule is
 ''' part of the shared signature, but this helper does not touch it.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case216_R81335](ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, _
ByVal oRule As Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, _
ByVal winProps As Global.WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC216, _
ByVal oAttributes As Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
  Dim rst As String = String.Empty
  Dim bDoTransform As Boolean

  ' Usually the value is already cached when this runs. Case216 evaluates it whenever the shape
  ' condition was true, and because winProps is shared, that result is reused here without calling
  ' CustomCondition again.
  If winProps.CFNotSet_IsGlassMouldingInTrackpoint Then
   winProps.CF_IsGlassMouldingInTrackpoint = CustomCondition("IsGlassMouldingInTrackpoint", New CustomBOMValueConditionParam(oAttributes))
   winProps.CFNotSet_IsGlassMouldingInTrackpoint = False
  End If
  bDoTransform = winProps.CF_IsGlassMouldingInTrackpoint
  ' The moulding code comes from the named custom function and replaces whatever earlier rules had
  ' set.
  If bDoTransform Then
   rst = CustomBOMValue("GetGlassMouldingCode", New CustomBOMValueParam(oAttributes))
   rc = rst
   AddHistoryLogEntryCustomFunctionRule(49227, rc, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "GetGlassMouldingCode")
  End If

  ' When the condition is false, the caller's code passes through untouched.
  Return rc
 End Function

 ''' <summary>
 ''' Two rules run in order, with the second one able to override the first. rc carries in the code
 ''' set by the earlier rules in Case216.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case216_R68652](ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, _
ByVal oRule As Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, _
ByVal winProps As Global.WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC216, _
ByVal oAttributes As Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
  Dim rst As String = String.Empty
  Dim bDoTransform As Boolean
  ' Rule 56358 fires for every unit type except "Glass Moulding Only", including an empty answer.
  oRule.SetMainProperties(56358, , , 216)
  bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_UnitType_UnitTypeAnswer, , "Unit Type", "Unit Type")) <> "Glass Moulding Only"
  If bDoTransform Then
   rst = "INCL_W/_GLASS"
   rc = rst
   AddHistoryLogEntryStandardValueRule(56358, rc, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "INCL_W/_GLASS")
  End If
  ' Rule 68651 runs after 56358. For example, a non-TrackPoint unit whose unit type is not "Glass
  ' Moulding Only" and whose door glass family is "Standard Quick Ship" first gets INCL_W/_GLASS
  ' and then GlassMoulding_PTO.
  oRule.SetMainProperties(68651, , , 216)
  bDoTransform = CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_UnitType_UnitTypeAnswer, , "Unit Type", "Unit Type")) = "Glass Moulding Only"
  ' Non-TrackPoint products are judged by the door panel glass family, and TrackPoint products by
  ' the sidelite glass family. Both accept "Standard Complete Line" or "Standard Quick Ship".
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_DoorPanel_DoorGlassFamilyAnswer, , "Door Panel", "Door Glass Family")) = "Standard Complete Line"
  If Not bDoTransform Then bDoTransform = (winProps.iPType <> ProductTypes.TrackPoint) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_DoorPanel_DoorGlassFamilyAnswer, , "Door Panel", "Door Glass Family")) = "Standard Quick Ship"
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_SidelitePanel_SideliteGlassFamilyAnswer, , "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship"
  If Not bDoTransform Then bDoTransform = (winProps.iPType = ProductTypes.TrackPoint) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_SidelitePanel_SideliteGlassFamilyAnswer, , "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line"
  If bDoTransform Then
   rst = "GlassMoulding_PTO"
   rc = rst
   AddHistoryLogEntryStandardValueRule(68651, rc, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "GlassMoulding_PTO")
  End If

  ' Returns INCL_W/_GLASS, GlassMoulding_PTO or the incoming code, depending on which of the two
  ' rules fired last.
  Return rc
 End Function

 ''' <summary>
 ''' Has no conditions and always returns the transom code while logging rule 49221. The rule object
 ''' it builds is not used by any check.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case217](ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String
  Dim sRetcode As String = String.Empty
  Dim oSourceWindow As AWindow = SourceWindow
  Dim oWrapping As MIREVELWrapping = Nothing
  Dim oGrilleApp As AGrilleApp = Nothing
  oWrapping = oSourceWindow.ParentWrapping
  oGrilleApp = oSourceWindow.Grilleapp
  Dim oRule As New BOMRule()
  oRule.Window = oSourceWindow
  oRule.Wrapping = oWrapping
  oRule.GrilleApp = oGrilleApp
  Dim rst As String = String.Empty
  ' Starting at True makes the single rule below unconditional.
  Dim bDoTransform As Boolean = True


  If bDoTransform Then
   rst = "Transom_PTO"
   sRetcode = rst
   AddHistoryLogEntryStandardValueRule(49221, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "Transom_PTO")
  End If

  Return sRetcode
 End Function

 ''' <summary>
 ''' Like Case217, this always returns the fixed code and logs rule 51617, whatever the window's
 ''' properties are.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case192](ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String
  Dim sRetcode As String = String.Empty
  Dim oSourceWindow As AWindow = SourceWindow
  Dim oWrapping As MIREVELWrapping = Nothing
  Dim oGrilleApp As AGrilleApp = Nothing
  oWrapping = oSourceWindow.ParentWrapping
  oGrilleApp = oSourceWindow.Grilleapp
  Dim oRule As New BOMRule()
  oRule.Window = oSourceWindow
  oRule.Wrapping = oWrapping
  oRule.GrilleApp = oGrilleApp
  Dim rst As String = String.Empty
  ' Initialised to True, so the rule below always fires.
  Dim bDoTransform As Boolean = True


  If bDoTransform Then
   rst = "HV___VWPSE"
   sRetcode = rst
   AddHistoryLogEntryStandardValueRule(51617, sRetcode, AssemblyID, , PartID, , BomHistoryActions.TransformedActioin, BomHistoryTargets.PartID, "HV___VWPSE")
  End If

  Return sRetcode
 End Function

 ''' <summary>
 ''' Routes on the window's series ID to exactly one of three helpers. Each helper starts from
 ''' String.Empty, so the result depends only on that helper.
 ''' </summary>
 Private Function [GetWindowPartIDValue_Case193](ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String
  Dim sRetcode As String = String.Empty
  Dim oSourceWindow As AWindow = SourceWindow
  Dim oWrapping As MIREVELWrapping = Nothing
  Dim oGrilleApp As AGrilleApp = Nothing
  oWrapping = oSourceWindow.ParentWrapping
  oGrilleApp = oSourceWindow.Grilleapp
  Dim oRule As New BOMRule()
  oRule.Window = oSourceWindow
  oRule.Wrapping = oWrapping
  oRule.GrilleApp = oGrilleApp
  Dim bDoTransform As Boolean
  Dim winProps As New WindowInfo_WNPC193(oSourceWindow)

  Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

  ' Any series other than 18 and 1 goes to the R72530 helper. For example, series 5 takes this
  ' branch and neither of the two below.
  bDoTransform = (winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1)
  If bDoTransform Then
   sRetcode = GetWindowPartIDValue_Case193_R72530(AssemblyID, PartID, sRetcode, oRule, winProps, oAttributes)
  End If
  ' The three series tests exclude one another. For series 18, only R67051 runs and the earlier
  ' branch was skipped.
  bDoTransform = winProps.iSeriesID = 18
  If bDoTransform Then
   sRetcode = GetWindowPartIDValue_Case193_R67051(AssemblyID, PartID, sRetcode, oRule, winProps, oAttributes)
  End If
  ' Series 1 is handled only by R70033.
  bDoTransform = winProps.iSeriesID = 1
  If bDoTransform Then
   sRetcode = GetWindowPartIDValue_Case193_R70033(AssemblyID, PartID, sRetcode, oRule, winProps, oAttributes)
  End If

  ' Returns String.Empty if the selected helper leaves the code unchanged.
  Return sRetcode
 End Function

End Class
