' Maps a fixed set of case numbers to text values for bill-of-materials instructions on a window.
' Each case method takes the source window, an assembly ID and an instruction ID, and returns the
' instruction value as a string. Every value that a method assigns is also written to the history
' log, using the rule ID it came from. Most cases return one constant. Case 124 branches on a
' cached custom condition. Case 125 runs an ordered chain of glass-size and slab-style rules in
' which the last matching rule sets the result.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region " GetWindowInstructionValue "
  ''' <summary>
  ''' Case 92 always returns "HOLE", because its test flag is fixed at True. Cases 93 to 97 and 114
  ''' to 123 follow this same shape with only the literal and the logged rule ID changed.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case92(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    ' sRet starts empty and is returned as-is only when no test passes. In this method the test
    ' always passes, so the empty value is never returned.
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    ' SourceWindow must not be Nothing. Its ParentWrapping is read here before any test runs, so a
    ' null window raises NullReferenceException instead of returning an empty value.
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    ' MyRule holds the window, its wrapping and its grille app together. The rule checks in Case
    ' 125 pass this object to CSRuleVariableValue after calling SetMainProperties on it.
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "HOLE"
      sRet = local_result
      ' Logs the read under rule 5481, with the value, the assembly and instruction IDs, and the
      ' literal it came from. Every entry in this file passes -1, -1 in the same positions and
      ' uses the ReadValue action on the InstructionValue target.
      AddHistoryLogEntryStandardValueRule(5481, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "HOLE")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 93 returns "DEAD BORE". Case 97 returns the same text but logs it under a different rule
  ''' ID, so the history still tells the two cases apart.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case93(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "DEAD BORE"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(5482, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "DEAD BORE")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 94 returns the digit "4" as text. Callers get a string, not a number, and must convert it
  ''' themselves if they need arithmetic.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case94(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "4"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(5483, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "4")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 95 always returns "5" and logs it under rule 5484.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case95(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "5"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(5484, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "5")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 96 always returns "1" and logs it under rule 5485.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case96(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "1"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(5485, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "1")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 97 always returns "DEAD BORE", the same text as Case 93.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case97(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "DEAD BORE"
      sRet = local_result
      ' Rule 5529 is used here instead of the 5482 that Case 93 uses. The history entry therefore
      ' shows which case produced the text.
      AddHistoryLogEntryStandardValueRule(5529, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "DEAD BORE")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 114 returns the bracketed text exactly as written. Nothing in this method replaces the
  ''' bracketed name with another value; the brackets are part of the returned string.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case114(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "[LIWorkOrderNumber]"
      sRet = local_result
      ' The logged literal matches the returned string character for character, brackets included.
      AddHistoryLogEntryStandardValueRule(10355, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "[LIWorkOrderNumber]")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 121 returns the two-character string "00". A string comparison keeps it distinct from the
  ''' "0" that Case 122 returns, even though both would parse to zero.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case121(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "00"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(10356, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "00")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 122 always returns the single character "0" and logs it under rule 10357.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case122(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "0"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(10357, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "0")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 123 returns one space, not String.Empty. String.IsNullOrEmpty on this result is therefore
  ''' False, and a caller that tests for emptiness will treat it as a value.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case123(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      ' The result is a single space character, and the history entry below logs the same single
      ' space.
      local_result = " "
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(10358, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, " ")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 124 returns the "Bore Backset" instruction of the current assembly when custom condition
  ''' ICAP223 holds, and "0" when it does not. The condition is computed at most once per call and
  ''' then read from a cached field.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case124(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean
    ' This per-window info object holds the CF_ICAP223 result and the CFNotSet_ICAP223 flag.
    ' Together they let both branches below share one evaluation of the condition.
    Dim CurWin_WNAIV124 As New WindowInfo_WNAIV124(g_CurWin)
    ' The same lookup attributes, built from the window and the assembly ID, feed both the custom
    ' condition and the other-assembly lookup. Both calls therefore see the same context.
    Dim local_lookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    ' CustomCondition runs only while the flag says the value is unset. Clearing the flag
    ' afterwards stops a second evaluation in the check further down.
    If CurWin_WNAIV124.CFNotSet_ICAP223 Then
      CurWin_WNAIV124.CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(local_lookupAttributes))
      CurWin_WNAIV124.CFNotSet_ICAP223 = False
    End If
    bTestPassed = CurWin_WNAIV124.CF_ICAP223
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      ' Reads the "Bore Backset" instruction value of the assembly referred to as "Current
      ' Assembly" and uses it as this instruction's result.
      local_result = GetOtherAssemblyInstructionValue(local_lookupAttributes, "Current Assembly", "Bore Backset")
      sRet = local_result
      ' This branch logs with the virtual-function form of the history call. It records the
      ' function name and both lookup arguments instead of a constant.
      AddHistoryLogEntryVirtualFunctionRule(10359, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")
    End If
    ' Once the block above has run, the flag is False. This check therefore skips CustomCondition,
    ' and the negated test below reuses the stored result.
    If CurWin_WNAIV124.CFNotSet_ICAP223 Then
      CurWin_WNAIV124.CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(local_lookupAttributes))
      CurWin_WNAIV124.CFNotSet_ICAP223 = False
    End If
    ' Testing the negation of the same stored value means exactly one of the two branches assigns
    ' sRet. A true condition yields the looked-up backset; a false one yields "0".
    bTestPassed = Not CurWin_WNAIV124.CF_ICAP223
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "0"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59025, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "0")
    End If
    Return sRet
  End Function
  ''' <summary>
  ''' Case 125 starts from a default of "5.125" and then runs six rule groups in a fixed order. Each
  ''' group overwrites sRet and logs an entry when it matches, so the last matching group decides
  ''' the returned value.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case125(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim sRet As String = String.Empty
    Dim g_CurWin As WeltaRia.AWindow = SourceWindow
    '============== Variables for Product Library Variables =================
    Dim g_CurWrapping As WeltaRia.MIREVELWrapping = Nothing
    g_CurWrapping = g_CurWin.ParentWrapping
    Dim g_CurGrilleApp As WeltaRia.AGrilleApp = Nothing
    g_CurGrilleApp = g_CurWin.Grilleapp
    Dim MyRule As New BOMRule
    MyRule.Window = g_CurWin
    MyRule.Wrapping = g_CurWrapping
    MyRule.GrilleApp = g_CurGrilleApp

    ' Test the conditions
    Dim bTestPassed As Boolean
    ' The window info object exposes the question values that every rule group reads: the door and
    ' sidelite glass sizes, the slab styles, the custom sizes and the product type.
    Dim CurWin_WNAIV125 As New WindowInfo_WNAIV125(g_CurWin)
    ' The default rule always passes. As a result, the method never returns an empty string, even
    ' when no later rule matches.
    bTestPassed = True
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "5.125"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(10360, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "5.125")
    End If
    ' The rule ID is set on MyRule before each group's reads. Each call uses the same ID that the
    ' group's history entry logs, together with 125, the case number.
    MyRule.SetMainProperties(10361, 0, 125, 0, 0, 0)
    ' Each group checks the door panel answer first. The sidelite answer is checked only when the
    ' door answer fails, so either panel having the listed size is enough.
    bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "7 1/2 x 18 1/2"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "7 1/2 x 18 1/2"
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "15.125"
      sRet = local_result
      ' Example: a door glass size of "7 1/2 x 18 1/2" replaces the default "5.125" with "15.125"
      ' here. Later groups can still overwrite it.
      AddHistoryLogEntryStandardValueRule(10361, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "15.125")
    End If
    MyRule.SetMainProperties(59255, 0, 125, 0, 0, 0)
    ' This is an exact match on the full answer text, so "22 1/16 x 37 5/8" without "Camber Top"
    ' does not match this group.
    bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "22 1/16 x 37 5/8 Camber Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "22 1/16 x 37 5/8 Camber Top"
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "3.6875"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59255, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "3.6875")
    End If
    ' Matches an "8 x 42 Round Top" answer on either panel and sets "12.625", unless a later group
    ' matches too.
    MyRule.SetMainProperties(59257, 0, 125, 0, 0, 0)
    bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "8 x 42 Round Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "8 x 42 Round Top"
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "12.625"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59257, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "12.625")
    End If
    MyRule.SetMainProperties(59258, 0, 125, 0, 0, 0)
    ' The IsNullOrEmpty guard runs first, and AndAlso short-circuits. An unanswered question
    ' therefore fails the test instead of calling IndexOf on Nothing. The search ignores case, so
    ' "Oval" and "oval" also match.
    bTestPassed = Not String.IsNullOrEmpty(CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0
    If bTestPassed = False Then bTestPassed = Not String.IsNullOrEmpty(CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "8.75"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59258, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "8.75")
    End If
    ' This group ORs together nine alternatives: four exact sizes and one "Half" substring for the
    ' door, then the same five for the sidelite. Evaluation stops at the first one that passes.
    MyRule.SetMainProperties(59256, 0, 125, 0, 0, 0)
    bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "22 x 9"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "22 x 9 Camber Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "22 x 9 3/8 Camber Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")) = "22 x 10"
    ' Any door answer containing "half", in any letter case, matches this group. For example, a
    ' "Half Lite" answer sets "3.5".
    If bTestPassed = False Then bTestPassed = Not String.IsNullOrEmpty(CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV2_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "22 x 9"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "22 x 9 Camber Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "22 x 9 3/8 Camber Top"
    If bTestPassed = False Then bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")) = "22 x 10"
    If bTestPassed = False Then bTestPassed = Not String.IsNullOrEmpty(CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0
    ' Because this group comes after the Round Top and Oval groups, an answer that matches both
    ' this group and one of those ends with "3.5".
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "3.5"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59256, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "3.5")
    End If
    MyRule.SetMainProperties(60554, 0, 125, 0, 0, 0)
    ' Product type decides which answer is read. For a WindowPHDoorLight only the sidelite steel
    ' style counts; for any other type only the door slab style counts.
    bTestPassed = CurWin_WNAIV125.iPType <> ProductTypes.WindowPHDoorLight AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Window, "Door Panel", "Steel Slab Style")) = "5-Panel Linea"
    If bTestPassed = False Then bTestPassed = CurWin_WNAIV125.iPType <> ProductTypes.WindowPHDoorLight AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Window, "Door Panel", "Steel Slab Style")) = "Oso Slab"
    If bTestPassed = False Then bTestPassed = CurWin_WNAIV125.iPType = ProductTypes.WindowPHDoorLight AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Window, "Sidelite Panel", "Steel Sidelite Style")) = "5-Panel Linea"
    If bTestPassed = False Then bTestPassed = CurWin_WNAIV125.iPType = ProductTypes.WindowPHDoorLight AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Window, "Sidelite Panel", "Steel Sidelite Style")) = "Oso Slab"
    ' Example: a door panel of "7 1/2 x 18 1/2" with an "Oso Slab" style on a product that is not
    ' WindowPHDoorLight first gets "15.125", then "7" here. The history log keeps both entries.
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "7"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(60554, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "7")
    End If
    MyRule.SetMainProperties(59263, 0, 125, 0, 0, 0)
    ' All three conditions must hold for one panel: custom width 8, custom height 48, and the
    ' named style. Width and height are compared with the numbers 8 and 48 rather than with text.
    bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV7_DoorPanel_CustomDoorGlassSizeFloatValue", RuleVariableTypes.Text, CurWin_WNAIV125.QV7_DoorPanel_CustomDoorGlassSizeFloatValue, RuleSections.Window, "Door Panel", "Custom Door Glass Size")) = 8 AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV8_DoorPanel_CustomDoorGlassHeightFloatValue", RuleVariableTypes.Text, CurWin_WNAIV125.QV8_DoorPanel_CustomDoorGlassHeightFloatValue, RuleSections.Window, "Door Panel", "Custom Door Glass Height")) = 48 AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Window, "Door Panel", "Steel Slab Style")) = "2-Panel 48 XE Slab"
    ' The sidelite's three conditions are tested only when the door panel's combination fails.
    If bTestPassed = False Then
      bTestPassed = CSRuleVariableValue(MyRule, New RuleVariable("QV9_SidelitePanel_SideliteCustomGlassSizeFloatValue", RuleVariableTypes.Text, CurWin_WNAIV125.QV9_SidelitePanel_SideliteCustomGlassSizeFloatValue, RuleSections.Window, "Sidelite Panel", "Sidelite Custom Glass Size")) = 8 AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV10_SidelitePanel_SideliteCustomGlassHeightFloatValue", RuleVariableTypes.Text, CurWin_WNAIV125.QV10_SidelitePanel_SideliteCustomGlassHeightFloatValue, RuleSections.Window, "Sidelite Panel", "Sidelite Custom Glass Height")) = 48 AndAlso CSRuleVariableValue(MyRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Text, CurWin_WNAIV125.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Window, "Sidelite Panel", "Steel Sidelite Style")) = "2-Panel 48 XE Slab"
    End If
    ' This is the last group in the chain, so a match here sets "10.5" regardless of what the
    ' earlier groups assigned.
    If bTestPassed = True Then
      Dim local_result As String = String.Empty
      local_result = "10.5"
      sRet = local_result
      AddHistoryLogEntryStandardValueRule(59263, sRet, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReadValue, BomHistoryTargets.InstructionValue, "10.5")
    End If
    ' Returns the value from the last matching group, or "5.125" if no group after the default
    ' matched.
    Return sRet
  End Function
#End Region
End Class
