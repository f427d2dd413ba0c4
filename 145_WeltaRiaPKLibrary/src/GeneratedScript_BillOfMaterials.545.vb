' Computes bill-of-materials quantities for window parts. Each private function handles one case
' number, takes a window, an assembly ID and a part ID, and returns the quantity as a string. Each
' function builds a BOMRule bound to the window, its parent wrapping and its grille application,
' then applies its rules in order. A later rule that matches overwrites the value set by an
' earlier one, and every applied rule records a history entry under its own rule number.
' Conditional rules read option answers from a per-case WindowInfo object through
' CSRuleVariableValue. Case 358 instead derives the quantity from frame dimensions through two
' arithmetic helpers, and a function whose rules all fail returns an empty string.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Rule 60815 always sets the quantity to "1", then rule 81993 overwrites it with "2" when the
  ''' frame vintage answer is "Insulbar Frame" or "Unanswered". For example, "Insulbar Frame"
  ''' returns "2" and logs two entries, while any other answer returns "1" with one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case362(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean
    ' Supplies the frame vintage answer that is passed into each RuleVariable below.
    Dim oWindowData_WNPV362 As WindowInfo_WNPV362 = New WindowInfo_WNPV362(myWindow)

    ' This condition is fixed to True, so rule 60815 applies unconditionally and gives every
    ' window a default of "1".
    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60815, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    ' Sets rule 81993 and case 362 on oRule before CSRuleVariableValue reads the variable through
    ' that rule object.
    oRule.SetMainProperties(81993, 0, 0, 362, 0, 0)
    bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", 1, oWindowData_WNPV362.QV2_Frame_LumaFrameVintageAnswer, RuleSections.blank, "Frame", "Luma Frame Vintage")) = "Insulbar Frame")
    ' The second comparison runs only when the first fails, so the two checks act as an OR over
    ' the two accepted answers.
    If (bResult = False) Then
      bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", 1, oWindowData_WNPV362.QV2_Frame_LumaFrameVintageAnswer, RuleSections.blank, "Frame", "Luma Frame Vintage")) = "Unanswered")
    End If
    If (bResult = True) Then
      rc = "2"
      sValue = rc
      ' Logged as OverwriteValue because the "2" replaces the "1" already recorded under rule
      ' 60815.
      AddHistoryLogEntryStandardValueRule(81993, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "2")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60822, so the result is "1" for any window, assembly or part.
  ''' </summary>
  Private Function GetWindowPartValue_Case363(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60822, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60829, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case364(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60829, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60772, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case356(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60772, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has no default rule, so sValue stays empty unless the assembly ID is 126 or 129, which use
  ''' frame width, or 127 or 128, which use frame height. The two ID sets do not overlap, so at most
  ''' one helper runs, and any other assembly returns an empty string.
  ''' </summary>
  Private Function GetWindowPartValue_Case358(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes
    ' Carries the window and assembly ID so that GetWindowDimensionValue in the helpers can look
    ' up frame dimensions for this assembly.
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    If AssemblyID = 126 OrElse AssemblyID = 129 Then
      ' sValue is passed in as the starting rc, but the helper overwrites it with the first
      ' dimension it reads.
      sValue = GetWindowPartValue_Case358_R69935(AssemblyID, PartID, sValue, oRule, oAttributes)
    End If

    If AssemblyID = 127 OrElse AssemblyID = 128 Then
      sValue = GetWindowPartValue_Case358_R69939(AssemblyID, PartID, sValue, oRule, oAttributes)
    End If

    Return sValue
  End Function

  ''' <summary>
  ''' Computes (frame width + frame width) × 1.1 ÷ 12 as a chain of four logged steps under rules
  ''' 60775, 60776, 83598 and 60895. For example, a width of 36 gives 72, then 79.2, then about 6.6.
  ''' Each step parses the running text with FormatAsSingle and writes the result back as text with
  ''' SingleToString, so the value moves between steps as a string.
  ''' </summary>
  Private Function GetWindowPartValue_Case358_R69935(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' The arithmetic is done in Single, so results carry single-precision rounding before
    ' SingleToString converts them back.
    Dim dblTotal, dblEntered As Single
    Dim strValue As String = String.Empty
    dblTotal = 0
    dblEntered = 0
    Dim bResult As Boolean
    bResult = True
    If (bResult = True) Then
      ' The first dimension read replaces whatever rc held on entry, and it is logged as an
      ' overwrite.
      strValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = strValue
      AddHistoryLogEntryVirtualFunctionRule(60775, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Width")
      ' Reads the same width again as the operand, so this add step doubles the width.
      strValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      ' If both values parse, the sum becomes rc. If only the operand fails to parse, rc becomes
      ' the operand's raw text. If rc fails to parse, the ElseIf below decides what happens.
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal + dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "60776", "add to")
      End If
      ' The history entry is written whether or not the arithmetic succeeded, so errors and
      ' pass-through text are also logged.
      AddHistoryLogEntryVirtualFunctionRule(60776, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Width")
      ' The constant is given as text so that it goes through the same parse path as a dimension
      ' value.
      strValue = "1.1"
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal * dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "83598", "multiply by")
      End If
      ' Uses the standard-value log variant because the operand is the literal "1.1" rather than a
      ' dimension lookup.
      AddHistoryLogEntryStandardValueRule(83598, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Quantity, "1.1")
      ' The divisor is the fixed text "12", so this step never divides by zero. The result is the
      ' numerator divided by 12.
      strValue = "12"
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal / dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "60895", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(60895, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "12")
    End If
    ' The result may be a number, an error message built from m_sError, or unparsed text carried
    ' through from an earlier step.
    Return (rc)
  End Function

  ''' <summary>
  ''' Same chain as the frame width helper but using frame height, under rules 69936, 69937, 83599
  ''' and 69938. For example, a height of 60 gives 120, then 132, then 11.
  ''' </summary>
  Private Function GetWindowPartValue_Case358_R69939(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim dblTotal, dblEntered As Single
    Dim strValue As String = String.Empty
    dblTotal = 0
    dblEntered = 0
    Dim bResult As Boolean
    bResult = True
    If (bResult = True) Then
      ' The first height read overwrites the incoming rc and is logged as an overwrite.
      strValue = GetWindowDimensionValue(oAttributes, "Frame Height")
      rc = strValue
      AddHistoryLogEntryVirtualFunctionRule(69936, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Height")
      ' Reads the height a second time as the operand, so the add step doubles it.
      strValue = GetWindowDimensionValue(oAttributes, "Frame Height")
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal + dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "69937", "add to")
      End If
      AddHistoryLogEntryVirtualFunctionRule(69937, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Height")
      ' The multiplier text parses to 1.1 in Single, so the product is subject to single-precision
      ' rounding.
      strValue = "1.1"
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal * dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "83599", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(83599, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Quantity, "1.1")
      strValue = "12"
      ' Dividing by the constant "12" cannot hit a zero divisor. Only a non-numeric rc skips the
      ' division.
      If (FormatAsSingle(rc, dblTotal) = True) Then
        If (FormatAsSingle(strValue, dblEntered) = True) Then
          dblTotal = (dblTotal / dblEntered)
          rc = SingleToString(dblTotal)
        Else
          rc = strValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "69938", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(69938, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "12")
    End If
    ' Returns the final text, which the caller stores as the quantity for assemblies 127 and 128.
    Return (rc)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60777, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case359(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60777, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60782, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case360(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60782, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60788, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case357(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60788, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60791, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case361(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60791, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has no default value. Rule 60716 sets "1" for a sliding glass door whose operating panel
  ''' answer is the left or right panel. Rule 60718 sets "2" when the answer is "Left &amp; Right
  ''' Operating Panels". Any other product type or answer returns an empty string. Because the
  ''' answers compared are different strings, one answer value matches at most one of the two rules.
  ''' </summary>
  Private Function GetWindowPartValue_Case345(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean
    ' Supplies both the base product type and the operating panel answer that the conditions below
    ' test.
    Dim oWindowData_WNPV345 As WindowInfo_WNPV345 = New WindowInfo_WNPV345(myWindow)

    ' Tags oRule with rule 60716 and case 345 before the answer is read through it.
    oRule.SetMainProperties(60716, 0, 0, 345, 0, 0)
    ' AndAlso short-circuits, so the panel answer is read only when the base product type is a
    ' sliding glass door.
    bResult = ((oWindowData_WNPV345.iBasePType = ProductTypes.VSlidingGlassDoor) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", 1, oWindowData_WNPV345.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.blank, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"))
    If (bResult = False) Then
      ' Checked only when the left-panel test fails, which makes rule 60716 accept either
      ' single-panel answer.
      bResult = ((oWindowData_WNPV345.iBasePType = ProductTypes.VSlidingGlassDoor) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", 1, oWindowData_WNPV345.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.blank, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"))
    End If
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60716, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    ' Rule 60718 is evaluated whatever the first rule decided, and a match overwrites sValue with
    ' "2".
    oRule.SetMainProperties(60718, 0, 0, 345, 0, 0)
    bResult = ((oWindowData_WNPV345.iBasePType = ProductTypes.VSlidingGlassDoor) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", 1, oWindowData_WNPV345.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.blank, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels"))
    If (bResult = True) Then
      rc = "2"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60718, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "2")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60730, so it returns "2" for every input rather than the
  ''' usual "1".
  ''' </summary>
  Private Function GetWindowPartValue_Case347(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "2"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60730, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "2")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60734, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case348(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60734, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60762, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case351(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60762, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60769, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case353(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60769, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 59013, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case339(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(59013, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has one conditional rule, 60495, which returns "1" only when the slab material answer is
  ''' "Fiberglass". Any other answer returns an empty string and writes no history entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case341(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean
    ' Supplies the slab material answer that is wrapped in the RuleVariable below.
    Dim oWindowData_WNPV341 As WindowInfo_WNPV341 = New WindowInfo_WNPV341(myWindow)

    ' Sets rule 60495 and case 341 on oRule before CSRuleVariableValue reads the slab material
    ' through it.
    oRule.SetMainProperties(60495, 0, 0, 341, 0, 0)
    bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", 1, oWindowData_WNPV341.QV2_UnitType_SlabMaterialAnswer, RuleSections.blank, "Unit Type", "Slab Material")) = "Fiberglass")
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60495, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function

  ''' <summary>
  ''' Has a single unconditional rule, 60526, so it returns "1" for every input and logs one entry.
  ''' </summary>
  Private Function GetWindowPartValue_Case342(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
    Dim myWindow As AWindow = SourceWindow
    Dim sValue As String = String.Empty
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleApp As AGrilleApp = Nothing
    myWrapping = myWindow.ParentWrapping
    myGrilleApp = myWindow.Grilleapp
    Dim oRule As BOMRule = New BOMRule
    Dim rc As String = String.Empty
    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleApp
    Dim bResult As Boolean

    bResult = True
    If (bResult = True) Then
      rc = "1"
      sValue = rc
      AddHistoryLogEntryStandardValueRule(60526, sValue, AssemblyID, -1, PartID, -1, BomHistoryActions.OverwriteValue, BomHistoryTargets.Quantity, "1")
    End If
    Return (sValue)
  End Function


End Class
