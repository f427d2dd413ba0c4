' Computes the string value of window estimating instructions for cases 257 and 539 during a
' bill-of-materials pass. Case 257 sets up a BOMRule and lookup attributes for the window. It then
' picks one of two rule chains, depending on whether the base product type contains "sliding".
' Afterwards a welded-PVC transom rule may overwrite whatever that chain produced. Inside each
' chain, a single result string is passed through a fixed sequence of rule checks, where a
' matching rule either replaces the value or subtracts an offset from it, so the order of the
' checks decides the answer; every applied rule also writes a history entry with its rule id and
' action. Case 539 returns the backend name of the interior jamb extension application method
' answer with no conditions.
Imports System.Reflection
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface.Windows
Imports ZALDETIA.Foundation

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Window Instruction Routines - Auto Generated"
  ''' <summary>
  ''' Starts from an empty result, lets exactly one of the two base chains fill it, and then lets
  ''' rule 53849 override it for welded-PVC transom windows. Whatever strReturnCode holds at the end
  ''' is returned as is, including an empty string or an error text.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case257(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    'declare return variable
    Dim strReturnCode As String = String.Empty

    'create copies of parent window properties
    Dim currentWindow As WeltaRia.AWindow = SourceWindow
    ' These two are copied onto the rule below together with the window, so the rule instance
    ' carries the window's wrapping and grille objects through every check in this case.
    Dim wrappingApp As WeltaRia.MIREVELWrapping = Nothing
    Dim gridApp As WeltaRia.AGrilleApp = Nothing

    'get wrapping app (used for wrapping rules)
    wrappingApp = currentWindow.ParentWrapping

    'get grilles app (used for grille/muntin rules)
    gridApp = currentWindow.Grilleapp

    'create rule instance
    Dim rule As New BOMRule
    ' One BOMRule instance is shared by every check in case 257, including the helper chains it is
    ' passed to; SetMainProperties switches its rule id before each check.
    rule.Window = currentWindow
    rule.Wrapping = wrappingApp
    rule.GrilleApp = gridApp

    'declare rule variables
    Dim CurrentAssemblyInstString As String = String.Empty
    ' Assigning Nothing to a Single gives 0. Both values only mean something after FormatAsSingle
    ' has parsed into them.
    Dim ValueInInches As Single = Nothing
    Dim SillOffset As Single = Nothing

    'declare lookup routine attributes

    Dim winProps As New WindowInfo_WNAIV257(currentWindow)
    ' Built just before the chains run from the source window and the assembly id. Every question
    ' and other-assembly lookup in this case reads through it.
    Dim lookupRoutineAttributes As BOMLookupRoutineAttributes = Nothing

    'New Rule 257
    'Check rule variables
    'Set rule properties
    'RuleChecks
    'If CHECK TRUE...
    'Get Window Instruction Value

    lookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' This test and the one at the next If are exact complements, so precisely one chain runs. A
    ' missing base product type counts as not sliding. The search ignores case, so any casing of
    ' "sliding" anywhere in the text selects the sliding chain.
    If IsNothing(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
      ' strReturnCode is still empty at this point, so the non-sliding chain receives an empty
      ' starting value.
      strReturnCode = GetWindowInstructionValue_Case257_R69192(AssemblyID, InstructionID, strReturnCode,  _
                                            rule, winProps, lookupRoutineAttributes)
    End If


    If Not IsNothing(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      ' The sliding chain also starts from the empty value; its later subtraction rules can turn
      ' that empty input into an error text.
      strReturnCode = GetWindowInstructionValue_Case257_R69193(AssemblyID, InstructionID, strReturnCode,  _
                                            rule, winProps, lookupRoutineAttributes)
    End If


    'Check: IF Frame - TransomFrameMaterialAnswer (1995) = Welded PVC...
    'Check rule variables
    '        Frame - TransomFrameMaterialAnswer

    rule.SetMainProperties(53849, 0, 257, 0, 0, 0)

    ' Runs after either chain, so when it matches it discards the chain's result and rebuilds the
    ' value from the current assembly's Frame Depth instruction. It needs both the Window product
    ' type and the Welded PVC transom answer. Because of AndAlso, the question lookup is skipped
    ' for other product types.
    If winProps.iPType = WeltaRia.ProductTypes.Window _
              AndAlso CSRuleVariableValue(rule, New RuleVariable("QV7_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.ProductQuestion, winProps.QV7_Frame_TransomFrameMaterialAnswer, RuleSections.Parent, "Frame", "Transom Frame Material")) = "Welded PVC" Then


      'Modify - Frame Depth
      '[Instruction=84474]: Get Other Assembly Instruction Value
      CurrentAssemblyInstString = GetOtherAssemblyInstructionValue(lookupRoutineAttributes, "Current Assembly", "Frame Depth")
      ' Replaces the chain's result outright; if the Frame Depth lookup comes back empty, the
      ' subtraction below turns that into the rule 53850 error text.
      strReturnCode = CurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(53849, strReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Depth")


      ' The same rule object is switched to rule 53850 so that the subtraction is logged as its
      ' own rule, separate from the Frame Depth lookup.
      rule.SetMainProperties(53850, 0, 257, 0, 0, 0)
      'Modify - Get Question Float Value (Window)
      '[Instruction=9080]: Subtract From
      CurrentAssemblyInstString = "4.25"
      'subtract rule input from rule output (offset); save in output string
      If FormatAsSingle(strReturnCode, ValueInInches) Then
        ' Reached only when the Frame Depth value parsed. If that value is empty, the error branch
        ' runs instead. If it is non-empty but not numeric, it is kept unchanged and nothing is
        ' subtracted.
        If FormatAsSingle(CurrentAssemblyInstString, SillOffset) Then
          ' Example: Frame Depth "6.5" minus the offset 4.25 gives 2.25.
          ValueInInches = ValueInInches - SillOffset
          ' The numeric result goes back into the string form that every rule in this class passes
          ' along.
          strReturnCode = SingleToString(ValueInInches)
        Else
          'In event rule input is a formula rather than a value, do not attempt calculation;
          strReturnCode = CurrentAssemblyInstString
        End If
      ElseIf strReturnCode.Length = 0 Then

        'Error: rule input empty
        strReturnCode = String.Format(m_sError, "53850", "subtract from")
      End If
      ' Logged whether or not the subtraction happened, with the fixed offset "4.25" recorded as
      ' the standard value.
      AddHistoryLogEntryStandardValueRule(53850, strReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_from, BomHistoryTargets.Estimating_Instructions, "4.25")
    End If

    ' May be a number, a formula text, an error text or empty, depending on which branch last
    ' touched the value.
    Return strReturnCode


  End Function


  ''' <summary>
  ''' Non-sliding chain for case 257: whatever rc comes in with, it is replaced by the Custom
  ''' Interior Jamb Extension Width question value of the window, and one history entry is written
  ''' under rule 8371.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case257_R69192( _
    ByVal AssemblyID As Integer, _
              ByVal InstructionID As Integer, _
              ByVal rc As String, _
       ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV257, _
              ByVal oAttributes As BOMLookupRoutineAttributes _
     ) As String
    Dim strCurrentAssemblyInstString As String = String.Empty
    ' If True makes this rule unconditional, so the replacement and history entry happen on every
    ' call.
    If True Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Interior Jamb Extension Width")
      ' Any value the question lookup returns, including an empty string, becomes the chain's
      ' result without any check.
      rc = strCurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(8371, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Custom Interior Jamb Extension Width")

    End If
    ' This value can still be overwritten by the welded-PVC transom rule in the caller.
    Return rc
  End Function

  ''' <summary>
  ''' Sliding chain for case 257. Rules 69190, 69188, 84569 and 84571 can each replace rc with a
  ''' frame question value. Rule 89631 subtracts the base jamb depth. Series 19, 21, 22 and 23 then
  ''' pass through R89629, rule 89329 or 89331 subtracts a fixed 5.5 or 7.25, and rule 80273 can
  ''' force "0" for assembly 129. A later match overwrites an earlier one, and each subtraction
  ''' works on whatever value came before it, so reordering the checks changes results.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case257_R69193( _
    ByVal AssemblyID As Integer, _
              ByVal InstructionID As Integer, _
              ByVal rc As String, _
       ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV257, _
              ByVal oAttributes As BOMLookupRoutineAttributes _
     ) As String
    ' Holds the value fetched or set by the rule currently being applied; it is reassigned for
    ' each rule and never carried from one rule to the next.
    Dim strCurrentAssemblyInstString As String = String.Empty
    ' Zero until FormatAsSingle parses rc into it; reused by each of the three subtraction rules
    ' in this chain.
    Dim ValueInInches As Single = Nothing
    Dim dOffset As Single = Nothing


    'Check rule variables
    '        Frame - OtherJambExtensionWidthAnswer

    oRule.SetMainProperties(69190, 0, 257, 0, 0, 0)


    ' Matches only for a Custom other-jamb-extension width, taking the Custom Jamb Overall Width
    ' question. The next rule requires this answer to be anything except Custom, so 69190 and
    ' 69188 never both set rc.
    If CSRuleVariableValue(oRule, _
             New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", _
               RuleVariableTypes.ProductQuestion, _
               winProps.QV2_Frame_OtherJambExtensionWidthAnswer, _
               RuleSections.Parent, _
               "Frame", _
               "Other Jamb Extension Width")) = "Custom" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
      ' The first possible assignment in this chain; until a rule matches, rc keeps the empty
      ' value passed in by the caller.
      rc = strCurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(69190, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")

    End If


    'Check rule variables
    '        Frame - OtherJambExtensionWidthAnswer
    '        Frame - JambWidthAnswer

    oRule.SetMainProperties(69188, 0, 257, 0, 0, 0)


    ' Requires Jamb Width to be "Other (Jamb Extension Included)" and a non-Custom extension
    ' width. In that case rc takes the Other Jamb Extension Width question value itself.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", _
              RuleVariableTypes.ProductQuestion, _
               winProps.QV3_Frame_JambWidthAnswer, _
               RuleSections.Parent, _
               "Frame", _
               "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", _
                                          RuleVariableTypes.ProductQuestion, _
                                          winProps.QV2_Frame_OtherJambExtensionWidthAnswer, _
                                          RuleSections.Parent, _
                                          "Frame", _
                                          "Other Jamb Extension Width" _
                                          )) <> "Custom") Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
      ' Overwrites nothing set earlier in this chain, because rule 69190 cannot have matched when
      ' this one does.
      rc = strCurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(69188, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")

    End If


    'Check rule variables
    '        Frame - JambWidthAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(84569, 0, 257, 0, 0, 0)


    ' Applies when Jamb Width is any answer except the Other option and the sill is All PVC Sill,
    ' taking the Jamb Width question value. Since 69188 needs the Other option, at most one of
    ' 69188 and 84569 sets rc.
    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", _
              RuleVariableTypes.ProductQuestion, _
               winProps.QV3_Frame_JambWidthAnswer, _
               RuleSections.Parent, _
               "Frame", _
               "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "All PVC Sill" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
      ' With an All PVC Sill this may be replaced straight away by rule 84571 below.
      rc = strCurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(84569, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Jamb Width")

    End If


    'Check rule variables
    '        Frame - SillTypeAnswer
    '        Frame - InteriorJambExtensionApplicationMethodAnswer

    oRule.SetMainProperties(84571, 0, 257, 0, 0, 0)


    ' Also requires All PVC Sill. Because it runs after rule 84569, an Applied 3 Sides answer
    ' replaces that Jamb Width value with the Base Jamb Depth question value.
    If CSRuleVariableValue(oRule, _
              New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", _
                 RuleVariableTypes.ProductQuestion, _
                 winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, _
                 RuleSections.Parent, _
                 "Frame", _
                 "Interior Jamb Extension Application Method")) = "Applied 3 Sides" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "All PVC Sill" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Base Jamb Depth")
      ' Last replacement before the subtraction rules; the fixed offsets of rules 89329 and 89331
      ' can still apply to it.
      rc = strCurrentAssemblyInstString
      AddHistoryLogEntryVirtualFunctionRule(84571, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")

    End If


    'Check: Sill Type != All PVC Sill...
    'Check rule variables
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(89631, 0, 257, 0, 0, 0)


    ' Skipped for series 21, 22, 23 and 24. It needs a sill other than All PVC Sill, so neither
    ' 84569 nor 84571 can have set rc, and the value it subtracts from comes only from 69190 or
    ' 69188. When neither of those matched, rc is still the caller's empty string and becomes the
    ' 89631 error text.
    If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) <> "All PVC Sill" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Base Jamb Depth")
      'subtract rule input from rule output (offset); save in output string
      If FormatAsSingle(rc, ValueInInches) Then
        ' The subtrahend is the Base Jamb Depth question value. If it does not parse, that raw
        ' text replaces rc and nothing is computed.
        If FormatAsSingle(strCurrentAssemblyInstString, dOffset) Then
          ' Example: a Custom Jamb Overall Width of "4" minus a Base Jamb Depth of "3.25" gives
          ' 0.75.
          ValueInInches = ValueInInches - dOffset
          ' Written back as text so the following rules can parse it again.
          rc = SingleToString(ValueInInches)
        Else
          'In event rule input is a formula rather than a value, do not attempt calculation;
          rc = strCurrentAssemblyInstString
        End If
      ElseIf rc.Length = 0 Then

        'Error: rule input empty
        rc = String.Format(m_sError, "89631", "subtract from")
      End If
      ' Logged with the Subtract_from action even when the value was passed through or replaced by
      ' an error text.
      AddHistoryLogEntryVirtualFunctionRule(89631, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_from, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")

    End If


    ' Series 19, 21, 22 and 23 go through R89629. Series 19 can therefore pass both this check and
    ' rule 89631, while series 24 passes neither.
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 19 Then

      ' R89629 hands rc back unchanged when neither of its rules matches, so this call can only
      ' replace the value.
      rc = GetWindowInstructionValue_Case257_R89629(AssemblyID, InstructionID, rc, _
  oRule, winProps, oAttributes)

    End If


    'Check: Base Jamb Depth Answer = (5 3/8" or 6 5/8")...
    'Check rule variables
    '        Frame - BaseJambDepthAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(89329, 0, 257, 0, 0, 0)


    ' The four alternatives reduce to this: Base Jamb Depth is 5 3/8" or 6 5/8", and the sill is
    ' All PVC Sill or Aluminum Sill. The doubled quote inside each literal is VB's escape for one
    ' quote character, so the stored answer must end with an inch mark to match.
    If (CSRuleVariableValue(oRule, _
              New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                 RuleVariableTypes.ProductQuestion, _
                 winProps.QV6_Frame_BaseJambDepthAnswer, _
                 RuleSections.Parent, _
                 "Frame", _
                 "Base Jamb Depth")) = "5 3/8""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "All PVC Sill") OrElse (CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV6_Frame_BaseJambDepthAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Base Jamb Depth" _
                                        )) = "5 3/8""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "Aluminum Sill") OrElse (CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV6_Frame_BaseJambDepthAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Base Jamb Depth" _
                                        )) = "6 5/8""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "All PVC Sill") OrElse (CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV6_Frame_BaseJambDepthAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Base Jamb Depth" _
                                        )) = "6 5/8""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "Aluminum Sill") Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=9080]: Subtract From
      strCurrentAssemblyInstString = "5.5"
      'subtract rule input from rule output (offset); save in output string
      If FormatAsSingle(rc, ValueInInches) Then
        ' The fixed offset "5.5" always parses, so only an unparsable rc skips the subtraction or
        ' triggers the 89329 error text.
        If FormatAsSingle(strCurrentAssemblyInstString, dOffset) Then
          ' Example: rc "6.625" minus 5.5 gives 1.125.
          ValueInInches = ValueInInches - dOffset
          ' The difference replaces rc for the remaining rules.
          rc = SingleToString(ValueInInches)
        Else
          'In event rule input is a formula rather than a value, do not attempt calculation;
          rc = strCurrentAssemblyInstString
        End If
      ElseIf rc.Length = 0 Then

        'Error: rule input empty
        rc = String.Format(m_sError, "89329", "subtract from")
      End If
      ' Records the fixed offset "5.5" as the standard value of this subtraction.
      AddHistoryLogEntryStandardValueRule(89329, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_from, BomHistoryTargets.Estimating_Instructions, "5.5")
    End If


    'Check: Base Jamb Depth Answer = 7 1/4"...
    'Check rule variables
    '        Frame - BaseJambDepthAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(89331, 0, 257, 0, 0, 0)


    ' Same sill pair as rule 89329 but only for a 7 1/4" Base Jamb Depth. The depth answers never
    ' overlap, so at most one fixed offset is subtracted.
    If (CSRuleVariableValue(oRule, _
              New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                 RuleVariableTypes.ProductQuestion, _
                 winProps.QV6_Frame_BaseJambDepthAnswer, _
                 RuleSections.Parent, _
                 "Frame", _
                 "Base Jamb Depth")) = "7 1/4""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "All PVC Sill") OrElse (CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV6_Frame_BaseJambDepthAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV6_Frame_BaseJambDepthAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Base Jamb Depth" _
                                        )) = "7 1/4""" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "Aluminum Sill") Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=9080]: Subtract From
      strCurrentAssemblyInstString = "7.25"
      'subtract rule input from rule output (offset); save in output string
      If FormatAsSingle(rc, ValueInInches) Then
        ' The literal "7.25" parses, so failure here can only come from rc.
        If FormatAsSingle(strCurrentAssemblyInstString, dOffset) Then
          ' Example: rc "9.25" minus 7.25 gives 2.
          ValueInInches = ValueInInches - dOffset
          ' Replaces rc before the final assembly-129 check.
          rc = SingleToString(ValueInInches)
        Else
          'In event rule input is a formula rather than a value, do not attempt calculation;
          rc = strCurrentAssemblyInstString
        End If
      ElseIf rc.Length = 0 Then

        'Error: rule input empty
        rc = String.Format(m_sError, "89331", "subtract from")
      End If
      ' Logged with "7.25" as the standard value, matching the offset that was used.
      AddHistoryLogEntryStandardValueRule(89331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_from, BomHistoryTargets.Estimating_Instructions, "7.25")
    End If


    'Check: Sill Type != All PVC Sill...
    'Check: Interior Jamb Extension Application Method Answer = ...
    'Check rule variables
    '        Frame - InteriorJambExtensionApplicationMethodAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(80273, 0, 257, 0, 0, 0)


    ' Only for assembly 129, with an Applied 3 Sides or Loose 3 Sides method and a sill that is
    ' neither All PVC Sill nor Aluminum Sill. This is the last check, so its "0" overrides
    ' everything computed earlier in this chain. AssemblyID is compared first, so other assemblies
    ' make no question lookups here.
    If (AssemblyID = 129 AndAlso CSRuleVariableValue(oRule, _
              New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", _
                 RuleVariableTypes.ProductQuestion, _
                 winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, _
                 RuleSections.Parent, _
                 "Frame", _
                 "Interior Jamb Extension Application Method")) = "Applied 3 Sides" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) <> "All PVC Sill" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) <> "Aluminum Sill") OrElse (AssemblyID = 129 AndAlso CSRuleVariableValue(oRule, _
                                          New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", _
                                            RuleVariableTypes.ProductQuestion, _
                                            winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, _
                                            RuleSections.Parent, _
                                            "Frame", _
                                            "Interior Jamb Extension Application Method" _
                                            )) = "Loose 3 Sides" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) <> "All PVC Sill" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) <> "Aluminum Sill") Then

      'Get - Add user text
      strCurrentAssemblyInstString = "0"
      ' A literal zero, so the caller gets "0" no matter what rc held before.
      rc = strCurrentAssemblyInstString

      ' Logged as an assignment with "0" as the standard value.
      AddHistoryLogEntryStandardValueRule(80273, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "0")

    End If


    ' This may still be overwritten by the welded-PVC transom rule in the caller.
    Return rc
  End Function


  ''' <summary>
  ''' Aluminum-sill rules for series 19, 21, 22 and 23. Rule 89628 takes Jamb Width when Jamb Width
  ''' is not the Other option. Rule 89630 then replaces it with Base Jamb Depth for Applied 3 Sides.
  ''' When neither matches, the incoming rc passes through, and the result then feeds the
  ''' fixed-offset rules in R69193.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case257_R89629( _
    ByVal AssemblyID As Integer, _
              ByVal InstructionID As Integer, _
              ByVal rc As String, _
       ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV257, _
              ByVal oAttributes As BOMLookupRoutineAttributes _
     ) As String
    ' Receives the question value of whichever rule matches; it stays empty when neither rule
    ' applies.
    Dim strCurrentAssemblyInstString As String = String.Empty


    'Check rule variables
    '        Frame - JambWidthAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(89628, 0, 257, 0, 0, 0)


    ' Mirrors rule 84569 but for Aluminum Sill: any Jamb Width answer except "Other (Jamb
    ' Extension Included)" selects the Jamb Width question value.
    If Not (CSRuleVariableValue(oRule, _
             New RuleVariable("QV3_Frame_JambWidthAnswer", _
               RuleVariableTypes.ProductQuestion, _
               winProps.QV3_Frame_JambWidthAnswer, _
               RuleSections.Parent, _
               "Frame", _
               "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "Aluminum Sill" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
      ' Replaces any value set earlier in R69193, including a result already reduced by rule 89631
      ' for series 19.
      rc = strCurrentAssemblyInstString
      ' Logged under rule 89628 even though the instruction used is 8371.
      AddHistoryLogEntryVirtualFunctionRule(89628, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Jamb Width")

    End If


    'Check: Interior Jamb Extension Application Method Answer = ...
    'Check: Sill Type = Aluminum Sill...
    'Check rule variables
    '        Frame - InteriorJambExtensionApplicationMethodAnswer
    '        Frame - SillTypeAnswer

    oRule.SetMainProperties(89630, 0, 257, 0, 0, 0)


    ' Runs after rule 89628, so with Applied 3 Sides and an Aluminum Sill the Base Jamb Depth
    ' value wins over Jamb Width.
    If CSRuleVariableValue(oRule, _
              New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", _
                 RuleVariableTypes.ProductQuestion, _
                 winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, _
                 RuleSections.Parent, _
                 "Frame", _
                 "Interior Jamb Extension Application Method")) = "Applied 3 Sides" AndAlso CSRuleVariableValue(oRule, _
                                      New RuleVariable("QV4_Frame_SillTypeAnswer", _
                                        RuleVariableTypes.ProductQuestion, _
                                        winProps.QV4_Frame_SillTypeAnswer, _
                                        RuleSections.Parent, _
                                        "Frame", _
                                        "Sill Type" _
                                        )) = "Aluminum Sill" Then

      'Modify - Get Question Float Value (Window)
      '[Instruction=8371]: Get Question Float Value (Window)
      strCurrentAssemblyInstString = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Base Jamb Depth")
      ' With both rules matching, rc is assigned twice; only this second value is returned.
      rc = strCurrentAssemblyInstString
      ' A second history entry follows the one from rule 89628, so the log shows both assignments
      ' in order.
      AddHistoryLogEntryVirtualFunctionRule(89630, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")

    End If


    ' Returned to R69193, where rules 89329 or 89331 may still subtract 5.5 or 7.25 from it.
    Return rc
  End Function


  ''' <summary>
  ''' Case 539 always returns the backend name of the window's current Interior Jamb Extension
  ''' Application Method answer and writes one history entry under rule 44546. The rule set-up
  ''' follows the same pattern as case 257.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case539(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    'declare return variable
    Dim strReturnCode As String = String.Empty

    'create copies of parent window properties
    Dim currentWindow As WeltaRia.AWindow = SourceWindow
    ' Filled from the window just below and attached to the rule in the same way as in case 257.
    Dim wrappingApp As WeltaRia.MIREVELWrapping = Nothing
    Dim gridApp As WeltaRia.AGrilleApp = Nothing

    'get wrapping app (used for wrapping rules)
    wrappingApp = currentWindow.ParentWrapping

    'get grilles app (used for grille/muntin rules)
    gridApp = currentWindow.Grilleapp

    'create rule instance
    Dim rule As New BOMRule
    ' The rule is prepared but never switched to a rule id here; the history entry gives 44546
    ' directly instead.
    rule.Window = currentWindow
    rule.Wrapping = wrappingApp
    rule.GrilleApp = gridApp

    'declare rule variables
    Dim currentAssemblyInstString As String = String.Empty

    'declare lookup routine attributes
    Dim lookupRoutineAttributes As BOMLookupRoutineAttributes = Nothing

    'New Rule 539
    'Check rule variables
    'Set rule properties
    'RuleChecks
    'If CHECK TRUE...
    'Get Window Instruction Value

    lookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' If True makes the lookup unconditional for every window and assembly.
    If True Then


      '[Instruction=70424]: Get Question Current Answer Backend Name (Window)
      currentAssemblyInstString = GetWindowQuestionCurrentAnswerBackendName(lookupRoutineAttributes, "Frame", "Interior Jamb Extension Application Method")
      ' The backend name is returned as is, so an empty answer yields an empty instruction value.
      strReturnCode = currentAssemblyInstString
      ' Logged as an assignment of the fetched backend name.
      AddHistoryLogEntryVirtualFunctionRule(44546, strReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign_new_value_to, BomHistoryTargets.Estimating_Instructions, "Get Question Current Answer Backend Name (Window)", "Frame", "Interior Jamb Extension Application Method")

    End If

    ' No later rule adjusts this value, unlike in case 257.
    Return strReturnCode


  End Function

#End Region


End Class
