' Decides, for one window and one assembly ID, whether the assembly stays in the bill of
' materials, with one private Boolean function per filter case. Each function wraps the source
' window in its own case-specific WindowInfo object and starts from True. It then runs its rules
' in a fixed order. Every rule whose condition holds overwrites the result with False (reject) or
' True (accept), and records the rule number and outcome through AddHistoryLogEntryFilterRule. The
' last matching rule decides, so reordering rules changes both the answer and the logged history.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Accepts the assembly only if custom condition A11I517C3 or A11I517C4 holds and the mulling
  ''' construction answer is neither of the two listed methods. Rule 1024 always fires, so without
  ''' accept rule 43315 the result would always be False, and rule 26839 can then undo an accept.
  ''' Example: C3 false, C4 true and answer "Box to Box - Modular" logs 1024, 43315 and 26839 and
  ''' returns False.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case48(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE48_WindowInfo As WindowInfo_WNAE48 = New WindowInfo_WNAE48(iLS)
    IsTrue = True
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(1024, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' CustomCondition runs at most once per WindowInfo object for each condition: the result is
    ' stored in the CF field and the CFNotSet flag is cleared, so a later read of the same
    ' condition reuses the stored value.
    If (wNAE48_WindowInfo.CFNotSet_A11I517C3) Then
      wNAE48_WindowInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
      wNAE48_WindowInfo.CFNotSet_A11I517C3 = False
    End If
    IsTrue = wNAE48_WindowInfo.CF_A11I517C3
    ' C4 is evaluated only when C3 is false, forming an OR that skips the second CustomCondition
    ' call once the first already passes.
    If Not (IsTrue) Then
      If (wNAE48_WindowInfo.CFNotSet_A11I517C4) Then
        wNAE48_WindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        wNAE48_WindowInfo.CFNotSet_A11I517C4 = False
      End If
      IsTrue = wNAE48_WindowInfo.CF_A11I517C4
    End If
    If IsTrue Then
      __ReturnValue = True
      AddHistoryLogEntryFilterRule(43315, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.AcceptedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Runs after the accept rule so these two mulling methods reject the assembly even when a
    ' custom condition accepted it.
    IsTrue = (wNAE48_WindowInfo.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
    If Not (IsTrue) Then
      IsTrue = (wNAE48_WindowInfo.QV2_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(26839, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Same shape as Case48, but only custom condition A11I517C4 can accept. The result is True only
  ''' when C4 holds and the mulling method is neither listed answer.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case49(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE49_WindowInfo As WindowInfo_WNAE49 = New WindowInfo_WNAE49(iLS)
    IsTrue = True
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(1028, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Uses the same once-only flag pattern as Case48, on this case's own WindowInfo object.
    If (wNAE49_WindowInfo.CFNotSet_A11I517C4) Then
      wNAE49_WindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
      wNAE49_WindowInfo.CFNotSet_A11I517C4 = False
    End If
    IsTrue = wNAE49_WindowInfo.CF_A11I517C4
    If IsTrue Then
      __ReturnValue = True
      AddHistoryLogEntryFilterRule(43316, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.AcceptedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    IsTrue = (wNAE49_WindowInfo.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
    If Not (IsTrue) Then
      IsTrue = (wNAE49_WindowInfo.QV2_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(26840, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Has only reject rules, so any rule that fires makes False final. The assembly passes only when
  ''' iPType is 39 and the sidelite panel answer is not "Panel Not Needed". The unit type must also
  ''' be Complete Unit, Sweep or Glass Only, or Slab Only together with the Steel Sidelite
  ''' direct-set option. Example: iPType 39 with "Slab Only" and "Steel Sidelite" skips rule 54223
  ''' and also rule 54350, returning True.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case52(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE52_WindowInfo As WindowInfo_WNAE52 = New WindowInfo_WNAE52(iLS)
    ' Rejects every window whose iPType is anything other than 39, so the last rule below only
    ' narrows the iPType 39 windows further.
    IsTrue = Not (wNAE52_WindowInfo.iPType = 39)
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(42573, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    IsTrue = (wNAE52_WindowInfo.QV2_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed")
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54219, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' A Slab Only unit is kept only with the Steel Sidelite option; every other unit type skips
    ' this rule.
    IsTrue = ((wNAE52_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Slab Only") AndAlso _
        Not (wNAE52_WindowInfo.QV5_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54223, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Builds an allow-list by chaining AndAlso Not. IsTrue stays true only if the unit type
    ' matches none of the four listed answers, so any other value, "Unanswered" included, is
    ' rejected.
    IsTrue = ((wNAE52_WindowInfo.iPType = 39) AndAlso _
        Not (wNAE52_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Complete Unit"))
    IsTrue = (IsTrue AndAlso Not (wNAE52_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Slab Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE52_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Sweep"))
    IsTrue = (IsTrue AndAlso Not (wNAE52_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Glass Only"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54350, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Has reject rules only. The assembly passes when the sidelite glass family is not one of the
  ''' four no-glass answers and ShortDescriptionIDList contains 21. The unit type must also be
  ''' Complete Unit, Slab Only or Glass Only.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case61(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE61_WindowInfo As WindowInfo_WNAE61 = New WindowInfo_WNAE61(iLS)
    ' The four no-glass answers, including "Unanswered", are tested in turn. Each later test runs
    ' only while no earlier one matched.
    IsTrue = (wNAE61_WindowInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")
    If Not (IsTrue) Then
      IsTrue = (wNAE61_WindowInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE61_WindowInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE61_WindowInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(7339, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Reads ShortDescriptionIDList from the class rather than from the window info, so this rule's
    ' outcome depends on what that list holds when the filter runs.
    IsTrue = Not (ShortDescriptionIDList.Contains(21))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(47240, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Same allow-list pattern as Case52: any unit type other than the three listed is rejected.
    IsTrue = Not (wNAE61_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Complete Unit")
    IsTrue = (IsTrue AndAlso Not (wNAE61_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Slab Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE61_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Glass Only"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54379, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Mirrors Case61 but tests the door panel glass family instead of the sidelite, and has no
  ''' short-description check. With reject rules only, the assembly passes when the door has glass
  ''' and the unit type is Complete Unit, Slab Only or Glass Only.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case38(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE38_WindowInfo As WindowInfo_WNAE38 = New WindowInfo_WNAE38(iLS)
    IsTrue = (wNAE38_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
    If Not (IsTrue) Then
      IsTrue = (wNAE38_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE38_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE38_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(7789, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    IsTrue = Not (wNAE38_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Complete Unit")
    IsTrue = (IsTrue AndAlso Not (wNAE38_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Slab Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE38_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Glass Only"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54376, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Rule 1106 rejects unconditionally, so the assembly is kept only when rule 1107 accepts a
  ''' two-screen option and rule 60346 does not then reject the unit type. Example: "Two Sliding
  ''' Screens" with "Screen Only" returns True. The same screen option with "Slab Only" returns
  ''' False.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case39(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE39_WindowInfo As WindowInfo_WNAE39 = New WindowInfo_WNAE39(iLS)
    IsTrue = True
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(1106, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    IsTrue = (wNAE39_WindowInfo.QV2_Screen_ScreenOptionAnswer = "Two Screens")
    If Not (IsTrue) Then
      IsTrue = (wNAE39_WindowInfo.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens")
    End If
    If IsTrue Then
      __ReturnValue = True
      AddHistoryLogEntryFilterRule(1107, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.AcceptedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Evaluated after the accept rule so a unit type other than Screen Only or Complete Unit
    ' overrides the accept.
    IsTrue = Not (wNAE39_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Screen Only")
    IsTrue = (IsTrue AndAlso Not (wNAE39_WindowInfo.QV4_UnitType_UnitTypeAnswer = "Complete Unit"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(60346, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

  ''' <summary>
  ''' Seven reject-only rules cover door and sidelite glass, glass moulding, panel choice and unit
  ''' type, and any match makes the result False. The assembly is kept only when the door glass is
  ''' neither a no-glass answer nor a bore, and no venting or listed named glass is chosen. The
  ''' moulding rules must also pass, the panel answer must fall outside None and Panels 1, 3 and 4,
  ''' and the unit type must be one of five allowed answers.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case42(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
    Dim __ReturnValue As Boolean = True
    Dim iLS As WeltaRia.AWindow
    iLS = SourceWindow
    Dim IsTrue As Boolean
    Dim wNAE42_WindowInfo As WindowInfo_WNAE42 = New WindowInfo_WNAE42(iLS)
    IsTrue = (wNAE42_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
    If Not (IsTrue) Then
      IsTrue = (wNAE42_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(6893, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Bore No Glass rejects as well, but is logged under its own rule number 7614, apart from rule
    ' 6893.
    IsTrue = (wNAE42_WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(7614, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' One OR chain of ten tests: two glazing-method answers, then prefix checks on four glass-name
    ' answers. Each name is checked with IsNullOrEmpty before StartsWith, so an unset name fails
    ' that test instead of throwing. Prefixes match ignoring case under the invariant culture, so
    ' a name starting "q470" counts like "Q470".
    IsTrue = (wNAE42_WindowInfo.QV3_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent")
    If Not (IsTrue) Then
      IsTrue = (wNAE42_WindowInfo.QV3_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent")
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV5_DoorPanel_SpecialtyGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV5_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If Not (IsTrue) Then
      IsTrue = (Not String.IsNullOrEmpty(wNAE42_WindowInfo.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso _
          wNAE42_WindowInfo.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", System.StringComparison.InvariantCultureIgnoreCase))
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(49071, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' The moulding rules apply only when iPType is not 39; for iPType 39 the moulding answer is
    ' ignored. "Unanswered" is rejected along with "No Glass Moulding".
    IsTrue = ((wNAE42_WindowInfo.iPType <> 39) AndAlso _
        (wNAE42_WindowInfo.QV9_DoorPanel_GlassMouldingAnswer = "No Glass Moulding"))
    If Not (IsTrue) Then
      IsTrue = ((wNAE42_WindowInfo.iPType <> 39) AndAlso _
          (wNAE42_WindowInfo.QV9_DoorPanel_GlassMouldingAnswer = "Unanswered"))
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(54354, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' The doubled quote in the literal stands for a single quote character inside the compared
    ' answer.
    IsTrue = ((wNAE42_WindowInfo.iPType <> 39) AndAlso _
        (wNAE42_WindowInfo.QV9_DoorPanel_GlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(68916, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Rejects None and Panels 1, 3 and 4. Any other answer, for instance "Panel 2", passes this
    ' rule.
    IsTrue = (wNAE42_WindowInfo.QV10_DoorPanel_PanelNeededAnswer = "None")
    If Not (IsTrue) Then
      IsTrue = (wNAE42_WindowInfo.QV10_DoorPanel_PanelNeededAnswer = "Panel 1")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE42_WindowInfo.QV10_DoorPanel_PanelNeededAnswer = "Panel 3")
    End If
    If Not (IsTrue) Then
      IsTrue = (wNAE42_WindowInfo.QV10_DoorPanel_PanelNeededAnswer = "Panel 4")
    End If
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(74056, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    ' Allow-list of five unit types. This case reads the answer from QV12, whereas the other cases
    ' read QV4.
    IsTrue = Not (wNAE42_WindowInfo.QV12_UnitType_UnitTypeAnswer = "Complete Unit")
    IsTrue = (IsTrue AndAlso Not (wNAE42_WindowInfo.QV12_UnitType_UnitTypeAnswer = "Slab Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE42_WindowInfo.QV12_UnitType_UnitTypeAnswer = "Glass Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE42_WindowInfo.QV12_UnitType_UnitTypeAnswer = "Glass Moulding Only"))
    IsTrue = (IsTrue AndAlso Not (wNAE42_WindowInfo.QV12_UnitType_UnitTypeAnswer = "Panel Only"))
    If IsTrue Then
      __ReturnValue = False
      AddHistoryLogEntryFilterRule(74195, __ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.RejectedByFilter, BomHistoryTargets.CurrentFilter)
    End If
    Return __ReturnValue
  End Function

End Class
