' Computes window instruction values as strings for the bill-of-materials partial class: each
' function takes a window, an assembly ID and an instruction ID and returns one value. Every
' function builds a BOMRule from the window, its parent wrapping and its grille app, then runs
' rule sections in order, each guarded by a condition. Each applied section changes a running
' string value and records itself through the history log methods, using its section number and
' action. Case285 is the long one: it seeds a value from another instruction of the current
' assembly and then adjusts it with arithmetic gated on the door panel and sidelite panel answers.
' Later sections in Case285 can overwrite earlier results, and the other functions either copy one
' looked-up value or set a constant.
Imports WeltaRia
Imports ZALDETIA.DataServices

Partial Public Class GeneratedScript_BillOfMaterials
 Inherits NonCS_BillOfMaterials
#Region "Generated Script Additions"
 ''' <summary>
 ''' Seeds the value from KVAL.1.61.10, then applies sections 59072, 59073 and 59074 when their
 ''' panel conditions hold. It then always runs a divide, subtract, negate and subtract sequence,
 ''' and finally may overwrite everything with KVAL.6.156.10. Example: with a seed of "40", door
 ''' answer "NP8", no "NS" in the sidelite answer and a Noble Panel #2 width of "5": 40−23=17,
 ''' +2=19, /2=9.5, −40=−30.5, ×−1=30.5, −5=25.5. NP8 is not in the 59046 list, so 25.5 is returned
 ''' in SingleToString's format.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case285(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule
   Dim BOMInfo As BOMLookupRoutineAttributes

   Dim WindowInstructionValue As String = String.Empty

   ' A Nothing SourceWindow throws a NullReferenceException here, before any rule runs.
   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   ' RuleData carries the window context into every CSRuleVariableValue call. SetMainProperties
   ' later switches its section number before each guarded section is evaluated.
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty
   ' ReturnSingle holds the parsed running value and ReturnSingle2 the operand. Both are reused by
   ' every arithmetic section, so each section parses them fresh from strings.
   Dim ReturnSingle As Single = 0
   Dim ReturnSingle2 As Single = 0
   Dim ValueCalculated As Boolean
   ' WindowInfo supplies the door and sidelite question answers that are passed as RuleVariable
   ' values in the conditions below.
   Dim WindowInfo As New WindowInfo_WNAIV285(ThisWindow)
   ' BOMInfo ties lookups to this window and assembly. Every GetOtherAssemblyInstructionValue call
   ' below reads from "Current Assembly" through it.
   BOMInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition
   ValueCalculated = True

   ' Always true because it was set just above, so the seed lookup always replaces the initial
   ' empty string.
   If ValueCalculated Then
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "KVAL.1.61.10")
     ' The looked-up text is taken as is, without parsing. A non-numeric or empty result only
     ' surfaces in later arithmetic sections, where FormatAsSingle fails on it.
     WindowInstructionValue = ReturnString
     'Add history log entry for bom rule call

     AddHistoryLogEntryVirtualFunctionRule(58967, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.1.61.10"})
   End If

   ' Set next bom rule section
   RuleData.SetMainProperties(59072, 0, 285, 0, 0, 0)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition

   'Execute If Check
   If String.IsNullOrEmpty(CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel"))) OrElse CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")).IndexOf("NP", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
     ' The section needs the door answer to contain "NP" anywhere, ignoring case. OrElse
     ' short-circuits, so IndexOf runs only on a non-empty answer, and an empty answer fails the
     ' test instead of throwing.
     ValueCalculated = False
   Else
     ValueCalculated = True
   End If

   ' Tried only when the door answer failed, so section 59072 applies when either the door answer
   ' or the sidelite answer contains "NP".
   If ValueCalculated = False Then
     'Execute If Check
     If String.IsNullOrEmpty(CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel"))) OrElse CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")).IndexOf("NP", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
       ValueCalculated = False
     Else
       ValueCalculated = True
     End If
   End If

   If ValueCalculated Then
     ' Subtract from the Current Value
     ReturnString = "23"
     ' The arithmetic pattern is the same in every section. If both strings parse, the operation
     ' is applied and the result is formatted back. If only the current value parses, the operand
     ' text replaces it. If the current value does not parse but is not empty, it is left
     ' untouched. If it is empty, it becomes an m_sError message naming the section and the verb.
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ReturnSingle -= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59072", "subtract from")
       End If
     End If
     ' This log entry is written whenever the section's condition held, even when the subtraction
     ' itself was skipped because of a parse failure.
     AddHistoryLogEntryStandardValueRule(59072, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Assembly, "23")
   End If

   ' Set next bom rule section
   RuleData.SetMainProperties(59073, 0, 285, 0, 0, 0)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition
   ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP8"
   ' This is whole-string equality, not containment as in the section above. For example, "NP81"
   ' satisfied 59072 but does not satisfy this test.
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP8"
   End If
   ' With the 59072 example, a door answer of exactly "NP8" turns 17 into 19 here.
   If ValueCalculated Then
     ' Add to the Current Value
     ReturnString = "2"
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ReturnSingle += ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59073", "add to")
       End If
     End If
     AddHistoryLogEntryStandardValueRule(59073, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "2")
   End If

   ' Set next bom rule section
   RuleData.SetMainProperties(59074, 0, 285, 0, 0, 0)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition

   'Execute If Check
   If String.IsNullOrEmpty(CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel"))) OrElse CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")).IndexOf("NS", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
     ' Section 59074 looks only at the sidelite answer and needs it to contain "NS". It does not
     ' fall back to the door answer.
     ValueCalculated = False
   Else
     ValueCalculated = True
   End If

   ' Subtracts the current assembly's Noble Panel #1 Cut Out Width. If that lookup does not parse,
   ' the lookup text replaces the running value (see the else branch below).
   If ValueCalculated Then
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "Noble Panel #1 Cut Out Width")
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ReturnSingle -= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59074", "subtract from")
       End If
     End If
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(59074, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Cut Out Width"})

   End If

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition
   ValueCalculated = True

   ' Always true, and no SetMainProperties call precedes this block. RuleData still holds section
   ' 59074, but no condition is evaluated here, and the logs use section numbers 59041 to 59044.
   If ValueCalculated Then
     ' Divide by the Current Value
     ReturnString = "2"
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ' The divisor is the constant 2, so this step cannot divide by zero once the current
         ' value parses.
         ReturnSingle /= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59041", "divide by")
       End If
     End If
     AddHistoryLogEntryStandardValueRule(59041, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Assembly, "2")
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "KVAL.1.61.10")
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ReturnSingle -= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59042", "subtract from")
       End If
     End If
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(59042, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.1.61.10"})

     ' Multiply by the Current Value
     ReturnString = "-1"
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ' Multiplying by −1 flips V/2 − S into S − V/2 before the last subtraction.
         ReturnSingle *= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59043", "multiply by")
       End If
     End If
     AddHistoryLogEntryStandardValueRule(59043, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.Assembly, "-1")
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "Noble Panel #2 Cut Out Width")
     If FormatAsSingle(WindowInstructionValue, ReturnSingle) = True Then
       If FormatAsSingle(ReturnString, ReturnSingle2) = True Then
         ReturnSingle -= ReturnSingle2
         WindowInstructionValue = SingleToString(ReturnSingle)
       Else
         WindowInstructionValue = ReturnString
       End If
     Else
       If WindowInstructionValue.Length = 0 Then
         WindowInstructionValue = String.Format(m_sError, "59044", "subtract from")
       End If
     End If
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(59044, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Cut Out Width"})

   End If

   ' Set next bom rule section
   RuleData.SetMainProperties(59046, 0, 285, 0, 0, 0)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition
   ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP7"
   ' This chain tests the door answer for exact equality with each listed code in turn, and stops
   ' evaluating once a code matches. "NP8" is not in this list.
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP11"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP12"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP14"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP15"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP17"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP19"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP20"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP81"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "NP82"
   End If
   ' A match discards everything computed above and replaces it with the KVAL.6.156.10 lookup.
   If ValueCalculated Then
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "KVAL.6.156.10")
     ' As with the seed, the lookup text is stored without parsing, so whatever the lookup returns
     ' is the function's result unless section 59047 overwrites it.
     WindowInstructionValue = ReturnString
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(59046, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.6.156.10"})
   End If

   ' Set next bom rule section
   RuleData.SetMainProperties(59047, 0, 285, 0, 0, 0)

   ' Check Control Variable(s)
   ' If these conditions are not met then check the Else rule condition
   ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP7"
   ' The sidelite answer is checked against the same NP codes plus NS4, NS6, NS7, NS8, NS9 and
   ' NS89. Because this runs after 59046, both sections can fire; they set the same lookup value,
   ' and two log entries are written.
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP11"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP12"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP14"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP15"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP17"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP19"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP20"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP81"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NP82"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS4"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS6"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS7"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS8"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS9"
   End If
   If ValueCalculated = False Then
     ValueCalculated = CSRuleVariableValue(RuleData, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.ImportedCustomQuestion, WindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "NS89"
   End If
   If ValueCalculated Then
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "KVAL.6.156.10")
     WindowInstructionValue = ReturnString
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(59047, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.6.156.10"})
   End If

   ' The result can be a number string, raw lookup text, or an m_sError message. It is empty only
   ' if the seed lookup returned empty and no later arithmetic section ran.
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Copies the current assembly's KVAL.7.126.10 value as is and logs it under section 58987. Its
 ''' condition is fixed at true, so the lookup always happens.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case301(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule
   Dim BOMInfo As BOMLookupRoutineAttributes

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty
   ' BOMInfo scopes the lookup to this window and assembly, as in Case285.
   BOMInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   If ValueCalculated Then
     ' Look in History
     ReturnString = GetOtherAssemblyInstructionValue(BOMInfo, "Current Assembly", "KVAL.7.126.10")
     WindowInstructionValue = ReturnString
     'Add history log entry for bom rule call
     AddHistoryLogEntryVirtualFunctionRule(58987, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.7.126.10"})

   End If
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Always returns "0" and logs a SetValue entry under section 10473. The window's wrapping and
 ''' grille app are still read, so a Nothing SourceWindow throws before the value is set.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case287(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   ' The condition is fixed at true, so the constant is always applied and logged.
   If ValueCalculated Then
     ReturnString = "0"
     WindowInstructionValue = ReturnString
     AddHistoryLogEntryStandardValueRule(10473, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "0")
   End If
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Same as Case287, but the SetValue entry is logged under section 10475.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case288(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   If ValueCalculated Then
     ReturnString = "0"
     WindowInstructionValue = ReturnString
     ' The log stores the literal "0" as both the result and the rule value.
     AddHistoryLogEntryStandardValueRule(10475, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "0")
   End If
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Returns the literal "0." with a trailing dot and logs it under section 59048. The text is not
 ''' passed through FormatAsSingle or SingleToString, so callers receive it exactly as written.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case289(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   If ValueCalculated Then
     ' Unlike the sibling functions, this constant keeps a trailing dot; any caller that compares
     ' strings rather than parsed numbers will see it as different from "0".
     ReturnString = "0."
     WindowInstructionValue = ReturnString
     AddHistoryLogEntryStandardValueRule(59048, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "0.")
   End If
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Always returns "0" and logs a SetValue entry under section 59049.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case290(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   ' The condition is fixed at true, so no rule variable is read and RuleData is not consulted.
   If ValueCalculated Then
     ReturnString = "0"
     WindowInstructionValue = ReturnString
     AddHistoryLogEntryStandardValueRule(59049, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "0")
   End If
   Return WindowInstructionValue
 End Function
 ''' <summary>
 ''' Always returns "0" and logs a SetValue entry under section 59050.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case291(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim ThisWindow As WeltaRia.AWindow = SourceWindow
   Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
   Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
   Dim RuleData As BOMRule

   Dim WindowInstructionValue As String = String.Empty

   ThisWrapping = ThisWindow.ParentWrapping
   ThisGrilleApp = ThisWindow.Grilleapp

   'Create a new BOMRule object and set properties
   RuleData = New BOMRule
   RuleData.Window = ThisWindow
   RuleData.Wrapping = ThisWrapping
   RuleData.GrilleApp = ThisGrilleApp

   Dim ReturnString As String = String.Empty

   ' Check Control Variable(s)
   ' If these conditions are not met then return value.
   Dim ValueCalculated As Boolean = True

   If ValueCalculated Then
     ReturnString = "0"
     WindowInstructionValue = ReturnString
     ' The section number passed here is the only thing that distinguishes this function's history
     ' entry from the other constant-zero functions.
     AddHistoryLogEntryStandardValueRule(59050, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Assembly, "0")
   End If
   Return WindowInstructionValue
 End Function
#End Region
End Class
