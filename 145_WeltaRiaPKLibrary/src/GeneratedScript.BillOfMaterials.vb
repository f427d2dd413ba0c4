' Builds the part ID string for one bill-of-materials line of a window, with one private function
' per case number (374, 357, 361, 349, 362). Each function starts from an empty result and binds a
' BOMRule to the window, its parent wrapping and its grille app. It then runs its rules in a fixed
' order. A rule logged as AddPrefix assigns the result outright, and a rule logged as AddSuffix
' appends to it, so reordering rules changes the output. After each rule changes the string, the
' matching AddHistoryLogEntry call records the rule ID and the accumulated value. Case 361 hands
' its result and rule object down a chain of two helper functions.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   ''' <summary>
   ''' Case 374 joins a fixed "AA___" start, a frame color code from lookup table 382, the fixed
   ''' "VBMC", and a length suffix chosen by the mulling construction answer. For example, with
   ''' answer "Double-Jamb Continuous" the result is "AA___" + color code + "VBMC-1.5"; with any
   ''' other answer it ends in "VBMC-2".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case374(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As AWindow = SourceWindow
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrilleApp As AGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      ' One rule object serves every rule in this function; SetMainProperties and
      ' SetLookupProperties change it in place before each rule that reads a question or a table.
      Dim oRule As New BOMRule() With { .Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp }
      Dim suffix As String = String.Empty
      Dim lookupID As String = ""
      Dim winProps As New WindowInfo_WNPC374(oWindow)
      ' The condition is constant, so this block always runs and always sets the starting value.
      If True Then
            suffix = "AA___"
            rc = suffix
            ' The log call comes after rc is updated, so each entry holds the string as it stands
            ' after this rule.
            AddHistoryLogEntryStandardValueRule(61258, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "AA___")
            oRule.SetMainProperties(61259, 0, 0, 374, 0, 0)
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' The answer is read in the Lookup section, and the returned text becomes the key into
            ' table 382.
            lookupID = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Lookup, "Color / Finish", "Frame Options Color"))
            ' Whatever LookupAttribute returns for this key is appended unchanged at the next
            ' step.
            suffix = DataAccess.LookupAttribute(lookupID, String.Empty,String.Empty,"382")
            rc += suffix
            AddHistoryLogEntryLookupTableRule(61259, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "Frame PVC Color Code (EntranceDoor)")
            suffix = "VBMC"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(85455, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "VBMC")
      End If
      oRule.SetMainProperties(75476, 0, 0, 374, 0, 0)
      ' This rule and the next use opposite tests on the same answer, so for a given answer
      ' exactly one of "-1.5" or "-2" is appended.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.None, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous" then
            suffix = "-1.5"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(75476, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "-1.5")
      End If
      oRule.SetMainProperties(75477, 0, 0, 374, 0, 0)
      ' SetMainProperties is called again so the rule object carries ID 75477 when the same
      ' question is read a second time.
      If Not(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.None, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous") then
            suffix = "-2"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(75477, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "-2")
      End If
   ' The result is the string built by the steps above.
   Return rc
   End Function

   ''' <summary>
   ''' Case 357 picks a two-character prefix from the series ID and, for some series, the product
   ''' branding answer. It then appends "NFRCLABEL". Every prefix rule assigns rc instead of
   ''' appending, so when several rules match, the last one in this order wins. Traces: series 2
   ''' gives "B-NFRCLABEL". Series 6 with "Nuance" first gets "N-", which rule 82397 then replaces,
   ''' giving "NPNFRCLABEL". Series 19 with "Nuance" gets "H-", skips the "N-" rule, and ends as
   ''' "NHNFRCLABEL". A series that no rule matches ends as plain "NFRCLABEL".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case357(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As AWindow = SourceWindow
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrilleApp As AGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      Dim oRule As New BOMRule() With { .Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp }
      Dim suffix As String = String.Empty
      Dim winProps As New WindowInfo_WNPC357(oWindow)
      ' Series IDs come in pairs that share a prefix; the pairs tested in these first three rules
      ' do not overlap, so at most one of the three fires.
      If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 23 Then
            suffix = "B-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82387, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "B-")
      End If
      If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
            suffix = "H-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82388, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "H-")
      End If
      If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
            suffix = "R-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82389, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "R-")
      End If
      oRule.SetMainProperties(82390, 0, 0, 357, 0, 0)
      ' Series 5 and 21 share the "Standard", "Omega", "Classic" and "Oreana" rules. Each side of
      ' the OrElse reads the same branding question.
      If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Standard") OrElse (winProps.iSeriesID = 21 AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Standard") then
            suffix = "S-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82390, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "S-")
      End If
      oRule.SetMainProperties(82399, 0, 0, 357, 0, 0)
      ' Series 6 gets its own codes per branding, in separate rules from series 5 and 21.
      If winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Standard" then
            suffix = "OI"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82399, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "OI")
      End If
      oRule.SetMainProperties(82391, 0, 0, 357, 0, 0)
      ' Series 19 and 24 are excluded here because the "NH" rule below covers them with Nuance.
      ' Series 6 passes this test, so its "N-" is later overwritten by "NP".
      If Not(winProps.iSeriesID = 19) AndAlso Not(winProps.iSeriesID = 24) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance" then
            suffix = "N-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82391, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "N-")
      End If
      oRule.SetMainProperties(82397, 0, 0, 357, 0, 0)
      If winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance" then
            suffix = "NP"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82397, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "NP")
      End If
      oRule.SetMainProperties(82392, 0, 0, 357, 0, 0)
      If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance") OrElse (winProps.iSeriesID = 24 AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance") then
            suffix = "NH"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82392, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "NH")
      End If
      oRule.SetMainProperties(82393, 0, 0, 357, 0, 0)
      If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Omega") OrElse (winProps.iSeriesID = 21 AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Omega") then
            suffix = "O-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82393, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "O-")
      End If
      oRule.SetMainProperties(82398, 0, 0, 357, 0, 0)
      If winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Omega" then
            suffix = "OW"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82398, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "OW")
      End If
      oRule.SetMainProperties(82394, 0, 0, 357, 0, 0)
      If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Classic") OrElse (winProps.iSeriesID = 21 AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Classic") then
            suffix = "C-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82394, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "C-")
      End If
      oRule.SetMainProperties(82395, 0, 0, 357, 0, 0)
      If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Oreana") OrElse (winProps.iSeriesID = 21 AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Oreana") then
            suffix = "OR"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82395, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "OR")
      End If
      ' This rule and the next test only the series ID, so no question is read and
      ' SetMainProperties is not called for them.
      If winProps.iSeriesID = 18 then
            suffix = "L-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(82396, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "L-")
      End If
      If winProps.iSeriesID = 1 then
            suffix = "T-"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(85552, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "T-")
      End If
      ' The label is appended with +=, so it follows whichever prefix won above, or stands alone
      ' if none matched.
      If True then
            suffix = "NFRCLABEL"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(60787, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "NFRCLABEL")
      End If
   Return rc
   End Function

   ''' <summary>
   ''' Case 361 starts from a slider series header found in lookup table 449, keyed by series ID and
   ''' product branding. It then appends a fixed code for series 1 or 18. For assembly 216 only, the
   ''' helper below rebuilds the value.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case361(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As AWindow = SourceWindow
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrilleApp As AGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      Dim oRule As New BOMRule() With { .Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp }
      Dim suffix As String = String.Empty
      Dim lookupID As String = ""
      Dim subSeriesID As String = ""
      Dim winProps As New WindowInfo_WNPC361(oWindow)
      oRule.SetMainProperties(60789, 0, 0, 361, 0, 0)
      If True then
            oRule.SetLookupProperties(385, 449, "Slider Series Header")
            ' The numeric series ID is converted to text to serve as the first lookup key; the
            ' branding answer read next is the second key.
            lookupID = CStr(winProps.iSeriesID)
            subSeriesID = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Lookup, "Unit Type", "Product Branding"))
            suffix = DataAccess.LookupAttribute(lookupID, subSeriesID,String.Empty,"449")
            rc = suffix
            AddHistoryLogEntryLookupTableRule(60789, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "Slider Series Header")
      End If
      ' These two suffix rules test different series IDs, so at most one of them applies.
      If winProps.iSeriesID = 1 then
            suffix = "H__WCIEA"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(60790, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "H__WCIEA")
      End If
      If winProps.iSeriesID = 18 then
            suffix = "H__WLIEA"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(60897, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "H__WLIEA")
      End If
      ' The helper's first step assigns "A___" to rc, so for assembly 216 the header and suffixes
      ' built above are replaced, not extended.
      If AssemblyID = 216 then
            rc = GetWindowPartIDValue_Case361_R73077(AssemblyID, PartID, rc, oRule, winProps)
      End If
   Return rc
   End Function
   ''' <summary>
   ''' Builds the assembly-216 part ID from the series ID and base color. It starts with "A___" and
   ''' adds a leading "A" except for series 21 to 24. It then adds a color code: from table 450 for
   ''' most series, or the fixed "W" for series 18 and "C" for series 1. It ends with "VIEA". Series
   ''' 21 to 24 then go on to the jamb width check. For example, series 18 gives "AA___WVIEA", and
   ''' series 22 gives "A___" + color code + "VIEA", possibly followed by "-C".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case361_R73077(AssemblyID As Integer,  PartID As Integer, rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC361) As String
      Dim suffix As String = String.Empty
      Dim lookupID As String = ""
      If True Then
          suffix = "A___"
          ' This assignment drops the incoming rc value, so callers cannot extend what they pass
          ' in.
          rc = suffix
          AddHistoryLogEntryStandardValueRule(89356, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "A___")
      End If
      If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
          suffix = "A"
          ' Unlike the AddPrefix rules, which replace rc, this step puts "A" in front of the
          ' existing text and keeps it. That turns "A___" into "AA___".
          rc = suffix & rc
          AddHistoryLogEntryStandardValueRule(89357, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.Prepend, BomHistoryTargets.PartIDString, "A")
      End If
      ' The rule ID is set before the series test, so the lookup properties set below are added to
      ' rule 86120.
      oRule.SetMainProperties(86120, 0, 0, 361, 0, 0)
      ' Series 18 and 1 skip the table and get fixed letters in the next two rules, so each series
      ' receives exactly one color part.
      If winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 Then
          oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
          lookupID = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
          suffix = DataAccess.LookupAttribute(lookupID, String.Empty, String.Empty, "450")
          rc += suffix
          AddHistoryLogEntryLookupTableRule(86120, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "Slider PVC Base Color Code")
      End If
      If winProps.iSeriesID = 18 Then
          suffix = "W"
          rc += suffix
          AddHistoryLogEntryStandardValueRule(86121, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "W")
      End If
      If winProps.iSeriesID = 1 Then
          suffix = "C"
          rc += suffix
          AddHistoryLogEntryStandardValueRule(86125, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "C")
      End If
      ' "VIEA" is always appended after the color part.
      If True Then
          suffix = "VIEA"
          rc += suffix
          AddHistoryLogEntryStandardValueRule(73079, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "VIEA")
      End If
      ' This tests the same four series excluded from the leading "A" above, so only those series
      ' reach the jamb extension rule.
      If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
          rc = GetWindowPartIDValue_Case361_R89353(AssemblyID, PartID, rc, oRule, winProps)
      End If
   Return rc
   End Function
   ''' <summary>
   ''' Appends "-C" only when all three conditions hold. The jamb width must be "Other (Jamb
   ''' Extension Included)", the other extension width must be "Custom", and the custom overall
   ''' width must be strictly greater than 9.75. Any other case returns rc unchanged.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case361_R89353(AssemblyID As Integer,  PartID As Integer, rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC361) As String
      Dim suffix As String = String.Empty
      oRule.SetMainProperties(89346, 0, 0, 361, 0, 0)
      ' AndAlso short-circuits, so the width is read and converted with CDbl only after the two
      ' text answers match. A width of 10 adds "-C", while exactly 9.75 does not. CDbl raises
      ' InvalidCastException if the returned text is not numeric.
      If CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV6_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV7_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) > 9.75)) Then
            suffix = "-C"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(89346, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "-C")
      End If
   Return rc
   End Function

   ''' <summary>
   ''' Case 349 takes the whole part ID from the custom BOM function "GETCURRENTAINST887". That
   ''' function receives attributes built from the source window and assembly ID, and its return
   ''' value becomes the result as is.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case349(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As AWindow = SourceWindow
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrilleApp As AGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      Dim oRule As New BOMRule() With { .Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp }
      Dim suffix As String = String.Empty
      Dim winProps As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      If True then
            ' The lookup attributes are built from the window and assembly ID, not from a
            ' WindowInfo class as in the other cases.
            suffix = CustomBOMValue("GETCURRENTAINST887", New CustomBOMValueParam(winProps))
            rc = suffix
            AddHistoryLogEntryCustomFunctionRule(70577, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "GETCURRENTAINST887")
      End If
   Return rc
   End Function

   ''' <summary>
   ''' Case 362 starts with "LH__" and appends a suffix based on the frame vintage answer. "Pre
   ''' August 2017" gives "LH__WVTHB-N". "Insulbar Frame" or "Unanswered" gives "LH__KCTHB-I". Any
   ''' other answer leaves plain "LH__".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case362(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
      Dim rc As String = String.Empty
      Dim oWindow As AWindow = SourceWindow
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrilleApp As AGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      Dim oRule As New BOMRule() With { .Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp }
      Dim suffix As String = String.Empty
      Dim winProps As New WindowInfo_WNPC362(oWindow)
      If True then
            suffix = "LH__"
            rc = suffix
            AddHistoryLogEntryStandardValueRule(60816, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddPrefix, BomHistoryTargets.PartIDString, "LH__")
      End If
      oRule.SetMainProperties(81991, 0, 0, 362, 0, 0)
      ' These vintage tests compare one answer against different strings, so at most one suffix is
      ' appended.
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.None, "Frame", "Luma Frame Vintage")) = "Pre August 2017" then
            suffix = "WVTHB-N"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(81991, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "WVTHB-N")
      End If
      oRule.SetMainProperties(81992, 0, 0, 362, 0, 0)
      ' "Unanswered" is compared as a literal answer value and gets the same suffix as "Insulbar
      ' Frame".
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.None, "Frame", "Luma Frame Vintage")) = "Insulbar Frame" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.None, "Frame", "Luma Frame Vintage")) = "Unanswered" then
            suffix = "KCTHB-I"
            rc += suffix
            AddHistoryLogEntryStandardValueRule(81992, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.AddSuffix, BomHistoryTargets.PartIDString, "KCTHB-I")
      End If
   Return rc
   End Function


 End Class
