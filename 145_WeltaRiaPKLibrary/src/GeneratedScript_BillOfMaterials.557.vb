' Works out the string value of one instruction for one window part by running a fixed chain of
' rules, in source order, against the same running result. Each rule tests its own condition:
' usually the part ID, and sometimes the window's product type or base product type. When a rule
' matches, it overwrites the result and records a history entry tagged with that rule's number.
' Because nothing stops the chain early, the last matching rule decides the value, starting from
' the constant "999". Three helper methods receive the running result, and their return value
' replaces it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Builds the shared context once. The window, its parent wrapping and its grille app go into a
  ''' BOMRule, and property wrappers are made for the grille app and the window. Lookup attributes
  ''' are keyed by window, assembly and part, so every rule and helper below reads the same objects.
  ''' The result stays a string throughout and is parsed and reformatted only where arithmetic is
  ''' applied.
  ''' </summary>
  Private Shadows Function GetWindowPartInstructionValue_Case15(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
    ' rc is the running result; each matching rule or helper replaces it.
    Dim rc As String = String.Empty
    Dim oRule As BOMRule
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleApp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oAttributes As BOMLookupRoutineAttributes
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    Dim sUValue As String = String.Empty
    Dim fUValue As Single = 0
    Dim fDValue As Single = 0
    Dim bHandled As Boolean
    ' The wrappers expose the product type (iPType) and base product type (sBasePType) that the
    ' non-part conditions below test.
    Dim gaProps As New GrilleAppInfo_WNPIV15(oGrilleApp)
    Dim winProps As New WindowInfo_WNPIV15(oWindow)
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)

    ' This first rule is unconditional, so a part that no later rule or helper changes ends with
    ' "999". The entry logged here records that default under rule 49895.
    bHandled = True
    If bHandled Then
      sUValue = "999"
      rc = sUValue
      AddHistoryLogEntryStandardValueRule(49895, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "999")
    End If
    ' True when the base product type is empty or does not contain "sliding" in any letter case.
    ' It is the logical opposite of the sliding test further down, so a window goes through either
    ' R56163 here or R60837 there.
    bHandled = Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
    If bHandled Then
      ' The helper gets the current rc ("999") and returns the value that replaces it. As shown
      ' below, R56163 returns it unchanged unless S1 or one of its part rules changes it.
      rc = GetWindowPartInstructionValue_Case15_R56163(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    ' Part IDs are matched by chained tests, each run only while no earlier test matched. PartID
    ' 148 or 150 copies the current assembly's "Interior Capping Cut Length" instruction,
    ' discarding whatever earlier rules set.
    bHandled = (PartID = 148)
    If Not bHandled Then
      bHandled = (PartID = 150)
    End If
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Capping Cut Length")
      rc = sUValue
      ' Virtual function entries log the lookup function's name and its arguments next to the
      ' resulting rc, so the history shows where the value came from.
      AddHistoryLogEntryVirtualFunctionRule(52026, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Interior Capping Cut Length")
    End If
    ' For casement windows, R56211 runs after the part rules above, so its returned value replaces
    ' theirs. For example, a casement window with PartID 148 keeps the interior capping length
    ' only if R56211 hands rc back unchanged.
    bHandled = (winProps.iPType = ProductTypes.casement)
    If bHandled Then
      rc = GetWindowPartInstructionValue_Case15_R56211(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    ' Parts 333, 332/338 and 334 each copy one named instruction of the current assembly. The
    ' names are passed as literal lookup keys, exactly as written.
    bHandled = (PartID = 333)
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Horizontal Mull Capping Length")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(55322, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Horizontal Mull Capping Length")
    End If
    bHandled = (PartID = 332)
    If Not bHandled Then
      bHandled = (PartID = 338)
    End If
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Horizontal Mull Lenght")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(55323, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Horizontal Mull Lenght")
    End If
    bHandled = (PartID = 334)
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "WeatherStrip Cut Length")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(55324, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "WeatherStrip Cut Length")
    End If
    ' Parts 339, 194 and 156 take this window's own frame height. Parts 89, 179 and 88 below take
    ' the overall frame width of the whole window set instead.
    bHandled = (PartID = 339)
    If Not bHandled Then
      bHandled = (PartID = 194)
    End If
    If Not bHandled Then
      bHandled = (PartID = 156)
    End If
    If bHandled Then
      sUValue = GetWindowDimensionValue(oAttributes, "Frame Height")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(59014, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Dimension Value (Window)", _
                                 "Frame Height")
    End If
    bHandled = (PartID = 89)
    If Not bHandled Then
      bHandled = (PartID = 179)
    End If
    If Not bHandled Then
      bHandled = (PartID = 88)
    End If
    If bHandled Then
      sUValue = GetWindowsetDimensionValue(oAttributes, "Overall Frame Width")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(59015, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Dimension Value (Windowset)", _
                                 "Overall Frame Width")
    End If
    ' Sliding windows go through R60837 after the earlier part rules, so its result replaces any
    ' value those rules set.
    bHandled = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
    'We will handle all sliding sash cases in one go so that we don't have to
    'worry about ending up with duplicate cases in the separate handling.
    If bHandled Then
      rc = GetWindowPartInstructionValue_Case15_R60837(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    ' For brickmould parts, 95 and 269 read the width instruction, while the eight IDs in the next
    ' rule read the height instruction of the current assembly.
    bHandled = (PartID = 95)
    If Not bHandled Then
      bHandled = (PartID = 269)
    End If
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Width")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(69401, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Brickmould Width")
    End If
    bHandled = (PartID = 109)
    If Not bHandled Then
      bHandled = (PartID = 110)
    End If
    If Not bHandled Then
      bHandled = (PartID = 372)
    End If
    If Not bHandled Then
      bHandled = (PartID = 373)
    End If
    If Not bHandled Then
      bHandled = (PartID = 267)
    End If
    If Not bHandled Then
      bHandled = (PartID = 268)
    End If
    If Not bHandled Then
      bHandled = (PartID = 374)
    End If
    If Not bHandled Then
      bHandled = (PartID = 375)
    End If
    If bHandled Then
      sUValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Height")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(69403, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Brickmould Height")
    End If
    ' Parts 616 and 615 start from the window set's overall frame height and then subtract 0.0625.
    ' Each step is logged separately: rule 90266 for the lookup and 90267 for the adjustment.
    bHandled = (PartID = 616)
    If Not bHandled Then
      bHandled = (PartID = 615)
    End If
    If bHandled Then
      sUValue = GetWindowsetDimensionValue(oAttributes, "Overall Frame Height")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(90266, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Dimension Value (Windowset)", _
                                 "Overall Frame Height")
      sUValue = "0.0625"
      ' The arithmetic runs only when both the looked-up value and the constant parse as Single.
      ' For example, an overall height of "60" becomes 60 - 0.0625 = 59.9375 before SingleToString
      ' formats it.
      If Me.FormatAsSingle(rc, fUValue) Then
        If Me.FormatAsSingle(sUValue, fDValue) Then
          fUValue = fUValue - fDValue
          rc = Me.SingleToString(fUValue)
        Else
          rc = sUValue
        End If
      Else
        ' If the lookup gave non-numeric text, that text passes through unchanged. Only an empty
        ' result is replaced, with m_sError filled in with the rule number and the verb for the
        ' failed operation.
        If rc.Length = 0 Then
          rc = String.Format(m_sError, "90267", "subtract from")
        End If
      End If
      ' Logged whether or not the subtraction happened, so the history shows rule 90267 even when
      ' rc holds an error message or unparsed text.
      AddHistoryLogEntryStandardValueRule(90267, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SubtractStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "0.0625")
    End If
    ' Part 614 follows the same pattern but adds 0.25 to the overall frame width, so "48" becomes
    ' 48.25. Empty and non-numeric results are handled the same way, under rule 90269.
    bHandled = (PartID = 614)
    If bHandled Then
      sUValue = GetWindowsetDimensionValue(oAttributes, "Overall Frame Width")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(90268, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Dimension Value (Windowset)", _
                                 "Overall Frame Width")
      sUValue = "0.25"
      If Me.FormatAsSingle(rc, fUValue) Then
        If Me.FormatAsSingle(sUValue, fDValue) Then
          fUValue = fUValue + fDValue
          rc = Me.SingleToString(fUValue)
        Else
          rc = sUValue
        End If
      Else
        If rc.Length = 0 Then
          rc = String.Format(m_sError, "90269", "add to")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(90269, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.AddStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "0.25")
    End If
    ' Unlike the other part rules, part 567 also needs a curtain wall product type. For any other
    ' type, the value left by earlier rules and helpers stays.
    bHandled = (PartID = 567) AndAlso (winProps.iPType = ProductTypes.curtainWall)
    If bHandled Then
      ' Reads the window's current float answer for "Part Length" in the "Parts" group, returned
      ' as a string like every other lookup.
      sUValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Parts", "Part Length")
      rc = sUValue
      AddHistoryLogEntryVirtualFunctionRule(74400, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Question Float Value (Window)", _
                                 "Parts", _
                                 "Part Length")
    End If
    ' rc holds the value from the last rule or helper that changed it, or the "999" default if
    ' none did.
    Return rc
  End Function

  ''' <summary>
  ''' Runs only for non-sliding windows, with rc normally holding "999" on entry. It receives the
  ''' same rule, property wrappers and attributes the caller built, so S1 and the lookups here see
  ''' the same context.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case15_R56163(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                           ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    ' rcx holds each lookup result before it is copied into rc.
    Dim rcx As String = String.Empty
    Dim bHandled As Boolean = True
    ' S1 always runs first, so the part rules below override whatever it returns for parts 61, 60,
    ' 65, 46, 193, 48, 47, 606 and 192.
    If bHandled Then
      rc = GetWindowPartInstructionValue_Case15_S1(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    ' Screen track parts 61, 60 and 65 take the current assembly's "Screen Track Length"
    ' instruction, logged as rule 51621.
    bHandled = (PartID = 61)
    If Not bHandled Then
      bHandled = (PartID = 60)
    End If
    If Not bHandled Then
      bHandled = (PartID = 65)
    End If
    If bHandled Then
      rcx = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Track Length")
      rc = rcx
      AddHistoryLogEntryVirtualFunctionRule(51621, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Screen Track Length")
    End If
    ' Parts 46 and 193 take the screen height, and parts 48, 47 and 606 take the screen width.
    ' Rule numbers 51623 and 51625 identify in the history which one set the value.
    bHandled = (PartID = 46)
    If Not bHandled Then
      bHandled = (PartID = 193)
    End If
    If bHandled Then
      rcx = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Height")
      rc = rcx
      AddHistoryLogEntryVirtualFunctionRule(51623, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Screen Height")
    End If
    bHandled = (PartID = 48)
    If Not bHandled Then
      bHandled = (PartID = 47)
    End If
    If Not bHandled Then
      bHandled = (PartID = 606)
    End If
    If bHandled Then
      rcx = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Width")
      rc = rcx
      AddHistoryLogEntryVirtualFunctionRule(51625, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Screen Width")
    End If
    ' Part 192 alone reads "Astragal Height", logged as rule 51626.
    bHandled = (PartID = 192)
    If bHandled Then
      rcx = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Astragal Height")
      rc = rcx
      AddHistoryLogEntryVirtualFunctionRule(51626, _
                                 rc, _
                                 AssemblyID, _
                                 InstructionID, _
                                 PartID, _
                                 -1, _
                                 BomHistoryActions.SetValueStandardValue, _
                                 BomHistoryTargets.Instruction, _
                                 "Get Other Assembly Instruction Value", _
                                 "Current Assembly", _
                                 "Astragal Height")
    End If
    ' In the caller, this value replaces rc, and later caller rules for the same part can still
    ' overwrite it.
    Return rc
  End Function

End Class
