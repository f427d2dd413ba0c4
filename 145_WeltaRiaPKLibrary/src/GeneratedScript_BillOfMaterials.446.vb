' Builds bill-of-materials part-ID strings for window parts in cases 288, 290, 282, 298 and 285.
' Each case entry function sets up a BOMRule with the window, its parent wrapping and grille app,
' and builds a case-specific WindowInfo. It then picks rule functions by series ID and passes a
' running rc string through each one, taking the returned string as the new rc. Each rule either
' replaces rc with a prefix or appends segments from lookup tables, custom functions or literal
' values, and logs every change with a history entry.
Imports WeltaRia
Imports PKLIBEX3

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Other Generated Methods for Standard Value Rules"
  ''' <summary>
  ''' Case 288 rule. Series 1 gets the prefix "TH__" and series 18 gets "LH__". It then appends the
  ''' exterior and interior color codes when their conditions hold, then "#TS" and a custom value,
  ''' and for series 1 it hands off to R84681. Example: series 1, assembly 132, both conditions true
  ''' gives "TH__" + exterior code + interior code + "#TS" + custom value + "-CN".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case288_R62309(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC288, _
 ByVal oAttributes As BOMLookupRoutineAttributes) As String


    ' rcValue holds only the segment from the latest step, while rc holds the whole value built so
    ' far.
    Dim rcValue As String = String.Empty

    'Attributes used in this rule
    'Base Color | Exterior Aluminum Base Color = QV5_BaseColor_ExteriorAluminumBaseColorAnswer
    'Window Configuration | Series ID = iSeriesID
    'Base Color | Interior Aluminum Base Color = QV6_BaseColor_InteriorAluminumBaseColorAnswer
    'Assembly Name | Does Assembly Name Contain Exterior Row = DoesAssemblyNameContainExteriorRow
    'Assembly Name | Does Assembly Name Contain Interior Row = DoesAssemblyNameContainInteriorRow

    Dim lookup_value As String = ""
    ' Series 1 and 18 cannot both match, so at most one prefix applies. The prefix is assigned
    ' rather than appended, so it drops whatever rc the caller passed. For any other series the
    ' caller's rc is kept and the later segments are appended to it.
    If winProps.iSeriesID = 1 Then
      rcValue = "TH__"
      rc = rcValue
      ' The history entry records the rule number, the value of rc after this step, the assembly
      ' and the part, and is marked Replaced because rc was overwritten rather than extended.
      AddHistoryLogEntryStandardValueRule(60462, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "TH__")
    End If
    If winProps.iSeriesID = 18 Then
      rcValue = "LH__"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(68242, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "LH__")
    End If

    ' oRule is given rule 62317 and case 288 before the lookup below, because that lookup reads
    ' its variable through oRule.
    oRule.SetMainProperties(62317, 0, 0, 288, 0, 0)
    'Wrapping table: SLIDER-VINYL_COLORS, Col: Exterior Aluminum Menu Color from Attribute: Slider Aluminum Exterior Color Code Simplified, Col: Code
    If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
      ' The condition runs only while the NotSet flag is still true. The flag is then cleared, so
      ' later rules that share this winProps reuse the cached result instead of calling
      ' CustomCondition again.
      winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
    End If
    ' The exterior color segment is appended only when the cached condition is true; otherwise
    ' this whole step, its lookup and its log entry are skipped.
    If winProps.CF_DoesAssemblyNameContainExteriorRow Then
      ' The lookup descriptor's second number, 487, is the same attribute code passed as text to
      ' LookupAttribute two lines below; the two must be kept in step.
      oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
      ' The base color answer text comes back through oRule and becomes the key that
      ' LookupAttribute translates into a code.
      lookup_value = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Textbox, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Sash, "Base Color", "Exterior Aluminum Base Color"))
      rcValue = DataAccess.LookupAttribute(lookup_value, String.Empty, String.Empty, "487")
      ' The code is appended with &=, so the prefix set above is kept in front of it.
      rc &= rcValue
      AddHistoryLogEntryLookupTableRule(62317, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "Slider Aluminum Exterior Color Code Simplified")
    End If

    ' Same pattern as the exterior block, under rule 67030, for the interior color using attribute
    ' 453 and its own cached condition.
    oRule.SetMainProperties(67030, 0, 0, 288, 0, 0)
    'Wrapping table: SLIDER-VINYL_COLORS, Col: Interior Aluminum Menu Color from Attribute: Slider Aluminum Interior Color Code Simplified, Col: Code
    If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
      ' This is cached the same way as the exterior condition, through its own NotSet flag on
      ' winProps.
      winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
    End If
    If winProps.CF_DoesAssemblyNameContainInteriorRow Then
      oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
      lookup_value = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Textbox, winProps.QV6_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Sash, "Base Color", "Interior Aluminum Base Color"))
      rcValue = DataAccess.LookupAttribute(lookup_value, String.Empty, String.Empty, "453")
      ' The interior code is appended after the exterior code, so their order in the part value
      ' follows the order of these two blocks.
      rc &= rcValue
      AddHistoryLogEntryLookupTableRule(67030, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "Slider Aluminum Interior Color Code Simplified")
    End If

    'Cust Fun rulestring "#TS+Variable (GETCURRENTAINST750)" converted to:
    If True Then
      ' This block always runs, so "#TS" and the custom value end every result of this rule, after
      ' any color codes.
      rcValue = "#TS"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(82520, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "#TS")
      ' CustomBOMValue is asked by name for "GETCURRENTAINST750", given the routine attributes,
      ' and its text is appended straight after "#TS".
      rcValue = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
      rc &= rcValue
      ' This is logged as a custom-function rule, not a standard-value rule, so the history shows
      ' where the segment came from.
      AddHistoryLogEntryCustomFunctionRule(67006, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "GETCURRENTAINST750")
    End If

    ' The "-CN" step is reachable only for series 1, and inside R84681 only for two assembly IDs.
    If winProps.iSeriesID = 1 Then
      ' Strings are passed ByVal here, so the callee's result must be assigned back to rc or its
      ' suffix would be lost.
      rc = GetWindowPartIDValue_Case288_R84681(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    Return rc

  End Function

  ''' <summary>
  ''' Appends "-CN" when the assembly ID is 132 or 171; for any other assembly rc comes back
  ''' unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case288_R84681(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC288, _
 ByVal oAttributes As BOMLookupRoutineAttributes) As String


    Dim rcValue As String = String.Empty

    If AssemblyID = 132 OrElse AssemblyID = 171 Then
      rcValue = "-CN"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(84682, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "-CN")
    End If

    Return rc

  End Function

  ''' <summary>
  ''' Case 288 rule that always starts over with "BH__" and appends the PVC base color code from
  ''' attribute 450. It then adds "PWHST" for series 2, 6 or 23, or "PWHHT" for series 19 or 24, and
  ''' finally the custom value GETCURRENTAINST804. Example: series 19 gives "BH__" + color code +
  ''' "PWHHT" + custom value.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case288_R62311(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC288, _
 ByVal oAttributes As BOMLookupRoutineAttributes) As String


    Dim rcValue As String = String.Empty

    'Attributes used in this rule
    'Base Color | Base Color = QV2_BaseColor_BaseColorAnswer
    'Window Configuration | Series ID = iSeriesID

    Dim lookup_value As String = ""
    ' This block always runs, so any rc the caller passed in is discarded and replaced by "BH__".
    If True Then

      rcValue = "BH__"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(60456, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "BH__")

      ' oRule is given rule 62323 and case 288 before the base color answer is read through it.
      oRule.SetMainProperties(62323, 0, 0, 288, 0, 0)
      'Wrapping table: SLIDER-VINYL_COLORS, Col: PVC Menu Color from Attribute: Slider PVC Base Color Code, Col: Code
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      lookup_value = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Textbox, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Sash, "Base Color", "Base Color"))
      rcValue = DataAccess.LookupAttribute(lookup_value, String.Empty, String.Empty, "450")
      rc &= rcValue
      AddHistoryLogEntryLookupTableRule(62323, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "Slider PVC Base Color Code")

    End If

    ' The series lists here and in the next check do not overlap, so at most one suffix is
    ' appended. Other series get no suffix and go straight to the custom value.
    If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 Then
      rcValue = "PWHST"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(60458, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "PWHST")
    End If

    If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
      rcValue = "PWHHT"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(60461, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "PWHHT")
    End If

    'Cust Fun rulestring "+Variable (GETCURRENTAINST804)" converted to:
    If True Then
      ' The custom value is always appended last, after the color code and any series suffix.
      rcValue = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
      rc &= rcValue
      AddHistoryLogEntryCustomFunctionRule(68413, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "GETCURRENTAINST804")
    End If

    Return rc

  End Function
  ''' <SUMMARY>
  ''' WINDOW PART ID VALUE RULES for Case 290
  ''' </SUMMARY>
  Private Function GetWindowPartIDValue_Case290(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    ' Case 290 entry. The window, its parent wrapping and its grille app are all attached to a new
    ' BOMRule so the rule functions can read answers through it. rc starts empty.
    Dim w As AWindow = SourceWindow
    Dim ww As MIREVELWrapping = Nothing
    Dim ga As AGrilleApp = Nothing
    ww = w.ParentWrapping
    ga = w.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = w
    oRule.Wrapping = ww
    oRule.GrilleApp = ga
    Dim rc As String = String.Empty
    ' winProps wraps the window and supplies the series ID used for dispatch and the answers used
    ' by the rules.
    Dim winProps As New WindowInfo_WNPC290(w)
    ' The two series lists do not overlap, so at most one rule runs. A series in neither list
    ' gives an empty string.
    If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 4 Then
      rc = GetWindowPartIDValue_Case290_R66331(AssemblyID, PartID, rc, oRule, winProps)
    End If
    If winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
      rc = GetWindowPartIDValue_Case290_R88729(AssemblyID, PartID, rc, oRule, winProps)
    End If
    Return rc

  End Function

  ''' <summary>
  ''' Case 290 rule that always produces "RH__" + the PVC base color code from attribute 450 +
  ''' "#TTR", discarding the incoming rc.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case290_R66331(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC290) As String


    Dim rcValue As String = String.Empty

    'Attributes used in this rule
    'Base Color | Base Color = QV2_BaseColor_BaseColorAnswer
    'Window Configuration | Series ID = iSeriesID

    Dim lookup_value As String = ""
    If True Then

      rcValue = "RH__"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(60694, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "RH__")

      ' oRule is given rule 60696 and case 290 so the base color read below is tied to this rule.
      oRule.SetMainProperties(60696, 0, 0, 290, 0, 0)
      'Wrapping table: SLIDER-VINYL_COLORS, Col: PVC Menu Color from Attribute: Slider PVC Base Color Code, Col: Code
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      lookup_value = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Textbox, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Sash, "Base Color", "Base Color"))
      rcValue = DataAccess.LookupAttribute(lookup_value, String.Empty, String.Empty, "450")
      rc &= rcValue
      AddHistoryLogEntryLookupTableRule(60696, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "Slider PVC Base Color Code")

      ' "#TTR" is appended after the looked-up color code, so it always ends this value.
      rcValue = "#TTR"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(66332, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "#TTR")

    End If

    Return rc

  End Function

  ''' <summary>
  ''' Case 290 rule for series 21 to 24 that replaces rc with the fixed text "USE__RAW" without
  ''' reading any window answers.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case290_R88729(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC290) As String


    Dim rcValue As String = String.Empty

    If True Then

      rcValue = "USE__RAW"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(88730, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "USE__RAW")

    End If

    Return rc

  End Function
  ''' <SUMMARY>
  ''' WINDOW PART ID VALUE RULES for Case 282
  ''' </SUMMARY>
  Private Function GetWindowPartIDValue_Case282(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    ' Case 282 entry, set up the same way as the other cases: a BOMRule holding the window,
    ' wrapping and grille app, an empty rc and a case-specific winProps.
    Dim w As AWindow = SourceWindow
    Dim ww As MIREVELWrapping = Nothing
    Dim ga As AGrilleApp = Nothing
    ww = w.ParentWrapping
    ga = w.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = w
    oRule.Wrapping = ww
    oRule.GrilleApp = ga
    Dim rc As String = String.Empty
    Dim winProps As New WindowInfo_WNPC282(w)
    ' This test is the exact complement of the next one. Every series therefore runs exactly one
    ' of R88453 (series other than 21 to 24) or R88422 (series 21 to 24).
    If Not winProps.iSeriesID = 21 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 24 Then
      rc = GetWindowPartIDValue_Case282_R88453(AssemblyID, PartID, rc, oRule, winProps)
    End If
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
      rc = GetWindowPartIDValue_Case282_R88422(AssemblyID, PartID, rc, oRule, winProps)
    End If
    Return rc

  End Function

  ''' <summary>
  ''' Case 282 rule that builds "RH__PRWRT1" + the jamb depth code from attribute 454. For series 1
  ''' the whole value is then replaced by "TH__PRWDT".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case282_R88453(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC282) As String


    Dim rcValue As String = String.Empty

    'Attributes used in this rule
    'Frame | Base Jamb Depth = QV2_Frame_BaseJambDepthAnswer
    'Window Configuration | Series ID = iSeriesID

    Dim lookup_value As String = ""
    If True Then

      rcValue = "RH__PRWRT1"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(88454, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "RH__PRWRT1")

      ' oRule is given rule 88455 and case 282 before the jamb depth answer is read through it.
      oRule.SetMainProperties(88455, 0, 0, 282, 0, 0)
      'Wrapping table: SLIDER-FRAME_CODES, Col: Base Jamb Depth from Attribute: Frame Jamb Depth Code (Slider), Col: Frame Code
      oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")
      lookup_value = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BaseJambDepthAnswer", RuleVariableTypes.Textbox, winProps.QV2_Frame_BaseJambDepthAnswer, RuleSections.Sash, "Frame", "Base Jamb Depth"))
      rcValue = DataAccess.LookupAttribute(lookup_value, String.Empty, String.Empty, "454")
      rc &= rcValue
      AddHistoryLogEntryLookupTableRule(88455, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "Frame Jamb Depth Code (Slider)")

    End If

    ' For series 1 this assignment overwrites the prefix and jamb code built above, even though
    ' that lookup and its log entry have already run. Series 1 therefore returns "TH__PRWDT", with
    ' both steps in the history.
    If winProps.iSeriesID = 1 Then
      rcValue = "TH__PRWDT"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(88456, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "TH__PRWDT")

    End If

    Return rc

  End Function

  ''' <summary>
  ''' Case 282 rule for series 21 to 24. It sets the prefix "A___WDJT-" and appends one width figure
  ''' picked by comparing the exact text of the jamb width answers.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case282_R88422(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC282) As String


    Dim rcValue As String = String.Empty

    'Attributes used in this rule
    'Frame | Jamb Width = QV3_Frame_JambWidthAnswer
    'Frame | Other Jamb Extension Width = QV4_Frame_OtherJambExtensionWidthAnswer
    'Frame | Custom Jamb Overall Width = QV5_Frame_CustomJambOverallWidthFloatValue

    If True Then

      ' This always runs, so the incoming rc is replaced before any width is appended.
      rcValue = "A___WDJT-"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(88419, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "A___WDJT-")

    End If

    ' Before each comparison, oRule is given the rule number that the matching log entry uses, so
    ' each answer is read under that rule.
    oRule.SetMainProperties(88423, 0, 0, 282, 0, 0)
    ' The comparison is on exact text, inch mark included, so any other spelling of the answer
    ' matches no branch.
    If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "5 3/8""" Then
      rcValue = "5.5"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(88423, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "5.5")
    End If

    ' Same exact-text check for the 6 5/8 inch answer, which appends "6.625".
    oRule.SetMainProperties(88425, 0, 0, 282, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "6 5/8""" Then
      rcValue = "6.625"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(88425, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "6.625")
    End If

    oRule.SetMainProperties(89079, 0, 0, 282, 0, 0)
    ' "7.25" is appended for three cases: the standard width answer, an extension of 8 1/4, or a
    ' custom width over 9.75. AndAlso short-circuits, so CDbl runs only when the answers are
    ' "Other" and "Custom". Example: Other, Custom, 10.5 gives "A___WDJT-7.25". With the same
    ' answers and 9.75 or less, no branch matches and rc stays "A___WDJT-".
    If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Textbox, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Opening, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Textbox, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Opening, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Textbox, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.Opening, "Frame", "Custom Jamb Overall Width"))) > 9.75) Then
      rcValue = "7.25"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(89079, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "7.25")
    End If

    oRule.SetMainProperties(89080, 0, 0, 282, 0, 0)
    ' Requires both the "Other" width answer and the exact 9 1/4 extension text.
    If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Textbox, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Opening, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" Then
      rcValue = "9.25"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(89080, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "9.25")
    End If

    oRule.SetMainProperties(89081, 0, 0, 282, 0, 0)
    ' The five width branches test values of the same answers that cannot be true together, so at
    ' most one width figure is appended.
    If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Textbox, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Opening, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Textbox, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Opening, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)" Then
      rcValue = "9.75"
      rc &= rcValue
      AddHistoryLogEntryStandardValueRule(89081, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "9.75")
    End If

    Return rc

  End Function
  ''' <SUMMARY>
  ''' WINDOW PART ID VALUE RULES for Case 298
  ''' </SUMMARY>
  Private Function GetWindowPartIDValue_Case298(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    ' Case 298 entry, set up like the others. Only series 1 or 18 reach a rule; every other series
    ' returns an empty string.
    Dim w As AWindow = SourceWindow
    Dim ww As MIREVELWrapping = Nothing
    Dim ga As AGrilleApp = Nothing
    ww = w.ParentWrapping
    ga = w.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = w
    oRule.Wrapping = ww
    oRule.GrilleApp = ga
    Dim rc As String = String.Empty
    Dim winProps As New WindowInfo_WNPC298(w)
    If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
      rc = GetWindowPartIDValue_Case298_R69866(AssemblyID, PartID, rc, oRule, winProps)
    End If
    Return rc

  End Function

  ''' <summary>
  ''' Replaces rc with the fixed value "AWHEELTANDEM" without reading any window answers.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case298_R69866(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC298) As String


    Dim rcValue As String = String.Empty

    If True Then

      rcValue = "AWHEELTANDEM"
      rc = rcValue
      AddHistoryLogEntryStandardValueRule(69865, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartValue, "AWHEELTANDEM")

    End If

    Return rc

  End Function
  ''' <SUMMARY>
  ''' WINDOW PART ID VALUE RULES for Case 285
  ''' </SUMMARY>
  Private Function GetWindowPartIDValue_Case285(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    ' Case 285 entry. Unlike cases 290, 282 and 298, it also builds routine attributes from the
    ' window and assembly ID and passes them to every rule.
    Dim w As AWindow = SourceWindow
    Dim ww As MIREVELWrapping = Nothing
    Dim ga As AGrilleApp = Nothing
    ww = w.ParentWrapping
    ga = w.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = w
    oRule.Wrapping = ww
    oRule.GrilleApp = ga
    Dim rc As String = String.Empty
    Dim winProps As New WindowInfo_WNPC285(w)
    ' oAttributes is built once here and shared by all the rule calls below.
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    ' These series checks overlap, so more than one rule can run for one window. Series 21 or 22
    ' run R62341 and then R89746. Series 23 or 24 run R68451 and then R89746. Each rule gets the
    ' rc left by the one before, so the call order decides the result.
    If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
      rc = GetWindowPartIDValue_Case285_R62341(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' oRule is given rule 83926 before the door answer is read. For series 1 the OrElse
    ' short-circuits and the answer is not read at all.
    oRule.SetMainProperties(83926, 0, 0, 0, 0, 0)
    ' Series 18 takes this branch only for the exact half-door answer text, and takes the next
    ' branch only for the complete-door text. Any other answer skips both.
    If winProps.iSeriesID = 1 OrElse (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", RuleVariableTypes.Textbox, winProps.QV9_Frame_CompleteDoorAnswer, RuleSections.Opening, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") Then
      rc = GetWindowPartIDValue_Case285_R83926(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' oRule is switched to rule 83947 before the same door answer is read again for the
    ' complete-door check.
    oRule.SetMainProperties(83947, 0, 0, 0, 0, 0)
    If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", RuleVariableTypes.Textbox, winProps.QV9_Frame_CompleteDoorAnswer, RuleSections.Opening, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
      rc = GetWindowPartIDValue_Case285_R83947(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
      rc = GetWindowPartIDValue_Case285_R68451(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
      rc = GetWindowPartIDValue_Case285_R89746(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    Return rc

  End Function

  ''' <summary>
  ''' Chooses further case 285 rules by product type. The first three checks compare iPType, while
  ''' the last compares iBasePType, so R72449 can run after one of the first three and receive its
  ''' rc.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R62341(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC285, _
 ByVal oAttributes As BOMLookupRoutineAttributes) As String


    If winProps.iPType = ProductTypes.PV83MC Then
      rc = GetWindowPartIDValue_Case285_R73636(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    If winProps.iPType = ProductTypes.PV83OX Then
      rc = GetWindowPartIDValue_Case285_R73638(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    If winProps.iPType = ProductTypes.PV83PF Then
      rc = GetWindowPartIDValue_Case285_R73640(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' This check uses the base product type, not the specific type, so it is tested independently
    ' of the three checks above.
    If winProps.iBasePType = ProductTypes.PV76 Then
      rc = GetWindowPartIDValue_Case285_R72449(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' If no product type matches, the incoming rc is returned unchanged.
    Return rc

  End Function
#End Region

End Class
