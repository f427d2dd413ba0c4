' Builds a part ID string for case 286 window parts by appending fixed route codes to the incoming
' rc value when the assembly ID and the window's answers match set values. Each rule block first
' stamps oRule with its rule ID through SetMainProperties. It then tests its condition through
' CSRuleVariableValue, and on a match it appends a code and logs an AppendValue history entry with
' the same rule ID and code. Nested functions receive rc and return it extended, so the caller
' must reassign rc from every call for the appended text to survive. Nothing in this class removes
' text from rc; blocks only add to it, in the order written.
Imports WeltaRia.ProductTypes
Imports WeltaRia.RuleSections
Imports WeltaRia.DAL

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region " Generated Code by PartConversion.ConvertPartToScriptElement() "

  ''' <summary>
  ''' Runs six rules in fixed order against the incoming rc and returns it with zero or more codes
  ''' appended. With the branches as written, one call mostly appends one code at most. For example,
  ''' AssemblyID 172 with glazing "Single Exterior &amp; Interior" and rc "X" skips rules 83894,
  ''' 83899 and 83902. It becomes "XMSAEXL" at rule 83905, and rules 83912 and 83917 add nothing
  ''' because their nested checks need assembly 174 or 170.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case286_R83895(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Holds the code chosen by the current matching block; it is overwritten in each block, so it
    ' never carries text from one rule to the next.
    Dim AilRoute As String = String.Empty

    ' Rule ID 83894
    oRule.SetMainProperties(83894, 0, 0, 286, 0, 0)
    ' Matches assembly 170 only with "Thermo Exterior & Interior". It matches assembly 131 with
    ' either that value or "Thermo Exterior Single Interior". Each OrElse branch builds its own
    ' RuleVariable and calls CSRuleVariableValue again, and AndAlso skips the call when the
    ' assembly test fails.
    If (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
      ' Rule element line number 1
      AilRoute = "MSTEXR"
      ' Concatenates rather than replaces, so whatever the caller or earlier rules put in rc stays
      ' in front of the new code.
      rc &= AilRoute
      ' Receives rc after the append, so the history entry records the accumulated value together
      ' with the code added by this rule.
      AddHistoryLogEntryStandardValueRule(83894, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSTEXR")
    End If

    ' Rule ID 83899
    oRule.SetMainProperties(83899, 0, 0, 286, 0, 0)
    ' Mirrors rule 83894 for assemblies 174 and 172: 174 only with "Thermo Exterior & Interior",
    ' 172 with either thermo value.
    If (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
      ' Rule element line number 4
      AilRoute = "MSTEXL"
      ' Appends to the running value, like the other rules in this function.
      rc &= AilRoute
      AddHistoryLogEntryStandardValueRule(83899, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSTEXL")
    End If

    ' Rule ID 83902
    oRule.SetMainProperties(83902, 0, 0, 286, 0, 0)
    ' VB gives AndAlso higher precedence than OrElse, so this reads as three alternatives. The
    ' first two need assembly 170 with glazing "Single Exterior & Interior" or "Thermo Exterior
    ' Single Interior", plus a reinforced meeting sash answer outside "MSA VR-C6-0" to "MSA
    ' VR-C6-4". The third is assembly 131 with "Single Exterior & Interior" and no sash test. For
    ' example, 170 with "Thermo Exterior Single Interior" and sash "MSA VR-C6-2" fails here and is
    ' handled by rule 83917 instead.
    If ((AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4") OrElse ((AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
      ' Rule element line number 7
      AilRoute = "MSAEXR"
      ' Appends the code chosen for rule 83902 to the running value.
      rc &= AilRoute
      AddHistoryLogEntryStandardValueRule(83902, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSAEXR")
    End If

    ' Rule ID 83905
    oRule.SetMainProperties(83905, 0, 0, 286, 0, 0)
    ' Five alternatives joined by OrElse, where AndAlso binds first. Assembly 174 matches with
    ' glazing "Single Exterior & Interior" or "Thermo Exterior Single Interior" only when the sash
    ' answer is exactly "No Reinforcement" or "Reinforced Meeting Sash". Assembly 172 matches
    ' "Single Exterior & Interior" with any sash answer.
    If (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
      ' Rule element line number 10
      AilRoute = "MSAEXL"
      ' Appends the code chosen for rule 83905 to the running value.
      rc &= AilRoute
      AddHistoryLogEntryStandardValueRule(83905, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSAEXL")
    End If

    ' Rule ID 83912
    oRule.SetMainProperties(83912, 0, 0, 0, 0, 0)
    ' Tests only the sash answer, against the C3 values 0 to 3 and the C6 values 0 to 4, with no
    ' assembly check; the nested function applies the assembly filter.
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
      ' rc is passed ByVal, so the nested result must be assigned back or its appended code is
      ' lost.
      rc = GetWindowPartIDValue_Case286_R83912(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Rule ID 83917
    oRule.SetMainProperties(83917, 0, 0, 0, 0, 0)
    ' The C6 values here also appear in rule 83912's list, so a C6 sash runs both nested functions
    ' in turn. Only one of them can append for a given AssemblyID, because 83911 needs 174 and
    ' 83918 needs 170.
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.String, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
      ' Reassigns rc for the same reason as the call for rule 83912.
      rc = GetWindowPartIDValue_Case286_R83917(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns the original rc unchanged when no rule matched.
    Return rc
  End Function
  ''' <summary>
  ''' Nested under rule 83912 and reached from the sash check above. It appends "MSAC3L-EXT" only
  ''' for assembly 174, otherwise it returns rc untouched.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case286_R83912(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Holds the code appended by rule 83911, if any.
    Dim AilRoute As String = String.Empty

    ' Rule ID 83911
    oRule.SetMainProperties(83911, 0, 0, 286, 0, 0)
    ' Both branches require AssemblyID 174 and differ only in the glazing answer, "Single Exterior
    ' & Interior" or "Thermo Exterior Single Interior".
    If (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
      ' Rule element line number 1
      AilRoute = "MSAC3L-EXT"
      ' Appends to the running value handed down by the caller.
      rc &= AilRoute
      ' Logs with the rule ID 83911, not the group ID 83912.
      AddHistoryLogEntryStandardValueRule(83911, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSAC3L-EXT")
    End If

    ' The caller reassigns rc from this return value.
    Return rc
  End Function
  ''' <summary>
  ''' Nested under rule 83917 and reached only for C6 sash answers from the shown caller. It is the
  ''' assembly 170 counterpart of rule 83911 and appends "MSAC3R-INT".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case286_R83917(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Holds the code appended by rule 83918, if any.
    Dim AilRoute As String = String.Empty

    ' Rule ID 83918
    oRule.SetMainProperties(83918, 0, 0, 286, 0, 0)
    ' Both branches require AssemblyID 170 and accept the same two glazing answers as rule 83911.
    If (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.String, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
      ' Rule element line number 1
      AilRoute = "MSAC3R-INT"
      ' Appends to the running value handed down by the caller.
      rc &= AilRoute
      ' Logs with the rule ID 83918, not the group ID 83917.
      AddHistoryLogEntryStandardValueRule(83918, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MSAC3R-INT")
    End If

    Return rc
  End Function
  ''' <summary>
  ''' Routes on winProps.iBasePType rather than on any rule variable, and it does not call
  ''' SetMainProperties itself. The three tests are separate If blocks rather than ElseIf, so each
  ''' runs in turn. Each block receives rc as returned by the block before it.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case286_R84121(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    ' The screen door branch is handled by the side rules in GetWindowPartIDValue_Case286_R84122
    ' below.
    If winProps.iBasePType = ProductTypes.ScreenDoor Then
      rc = GetWindowPartIDValue_Case286_R84122(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' The returned value replaces rc, so any text this call adds is kept for the patio door check
    ' that follows.
    If winProps.iBasePType = ProductTypes.StormDoor Then
      rc = GetWindowPartIDValue_Case286_R84133(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' Last of the three type checks; its result is what the function returns when it matches.
    If winProps.iBasePType = ProductTypes.PatioDoor Then
      rc = GetWindowPartIDValue_Case286_R84142(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns rc unchanged when iBasePType matches none of the three door types.
    Return rc
  End Function
  ''' <summary>
  ''' Chooses between left and right screen handling. Either of two answers can trigger a side: the
  ''' screen side or the luma panel setup.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case286_R84122(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    ' Rule ID 84123
    oRule.SetMainProperties(84123, 0, 0, 0, 0, 0)
    ' Matches when either answer is "Left", so a blank screen side with a luma panel setup of
    ' "Left" still takes the left path.
    If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.String, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.String, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Left" Then
      ' Reassigns rc so the left rule's result carries into the right side check.
      rc = GetWindowPartIDValue_Case286_R84123(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Rule ID 84128
    oRule.SetMainProperties(84128, 0, 0, 0, 0, 0)
    ' Evaluated independently of the left test. If one answer is "Left" and the other "Right",
    ' both nested calls run, left first, and each can add to rc.
    If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.String, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.String, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Right" Then
      rc = GetWindowPartIDValue_Case286_R84128(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns rc as extended by whichever side rules matched, or unchanged when neither answer is
    ' "Left" or "Right".
    Return rc
  End Function

#End Region

End Class
