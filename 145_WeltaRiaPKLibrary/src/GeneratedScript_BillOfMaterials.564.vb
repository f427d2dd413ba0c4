' Partial-class members that work out one bill-of-materials instruction value. The value comes in
' and goes out as the string rc, and each function applies rule-driven numeric adjustments to it.
' Each function tests the part, assembly, series, product type or an interview answer. For every
' test that holds, it adds or subtracts a fixed quantity, replaces rc with another instruction
' value of the current assembly, or passes rc to another rule function, so each step's output is
' the next step's input and the order of steps matters. Each applied adjustment is logged with its
' rule number and the resulting rc. The shared oRule is repositioned with SetMainProperties before
' answers are read through it.
Imports System.Math
Imports WeltaRia
Imports WeltaRia.Database

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  '! Start Generated Code	
      Private Function GetWindowPartInstructionValue_Case15_R73970(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Width at Center Panel Operating (Left) Exterior Glass Line (R73970--6/21/2010 12:35:38 PM)
      Dim sQuantity As String = String.Empty
      ' FormatAsSingle fills sum from rc and val from the quantity on each parse, so these
      ' starting zeros are placeholders; sum is reparsed from rc in every block rather than
      ' carried over between blocks.
      Dim sum As Single = 0
      Dim val As Single = 0

      ' SetMainProperties points the shared oRule at rule 73969 before CSRuleVariableValue reads
      ' the Operating Panel (Exterior View) answer through it.
      oRule.SetMainProperties(73969, 0, 0, 0, 15, 0)
      ' The first block matches the left or right operating panel answers and adds 0.625, so rc
      ' "10" becomes 10.625.
      Dim bCheck As Boolean = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
      ' The second lookup runs only when the first comparison failed.
      If Not bCheck Then bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
      If bCheck Then
          'Include Operating Panel 3 Add To 0.625
          sQuantity = "0.625"
          ' Shared arithmetic pattern: a numeric rc with a numeric quantity gets the new total
          ' written back as text; an unparsable quantity replaces rc; an empty rc becomes an error
          ' message; a non-empty, non-numeric rc, such as an error left by an earlier rule, passes
          ' through unchanged.
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' m_sError is formatted with the rule number and the operation wording, so the
              ' message names which adjustment found nothing to work on.
              rc = String.Format(Me.m_sError, "73969", "add to")
          End If
          ' The entry is written whenever the condition held, even if rc could not be adjusted,
          ' and records the resulting rc together with the constant applied.
          AddHistoryLogEntryStandardValueRule(73969, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "0.625")
      End If

      oRule.SetMainProperties(73976, 0, 0, 0, 15, 0)
      ' The 3LITE left and right answers and the Left & Right answer each add 3.5; rc "10" with
      ' Left & Right Operating Panels becomes 13.5.
      bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)")
      If Not bCheck Then bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
      If Not bCheck Then bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
      If bCheck Then
          'Include Operating Panel 3 Add To 3.5
          sQuantity = "3.5"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "73976", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(73976, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "3.5")
      End If

      oRule.SetMainProperties(73974, 0, 0, 0, 15, 0)
      ' Center-panel answers subtract 0.125 instead; rc "10" becomes 9.875.
      bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
      If Not bCheck Then bCheck = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
      If bCheck Then
          'Include Operating Panel 3 Subtract From 0.125
          sQuantity = "0.125"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "73974", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(73974, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "0.125")
      End If

      ' This test reads winProps.iPType directly rather than an answer through oRule, so it
      ' applies independently of the blocks above; a Mirgation product adds 3.8125 on top, e.g. 10
      ' + 0.625 + 3.8125 = 14.4375 for a left operating panel.
      bCheck = (winProps.iPType = ProductTypes.Mirgation)
      If bCheck Then
          'Include Operating Panel 3 Add To 3.8125
          sQuantity = "3.8125"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' Rule 73975 appears only in the error text and the log entry; oRule is not
              ' repositioned for this block.
              rc = String.Format(Me.m_sError, "73975", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(73975, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "3.8125")
      End If

  ' All quantities used here are eighths and sixteenths, which Single holds exactly, so sums of
  ' ordinary window sizes carry no rounding error.
  Return rc
  End Function

      ''' <summary>
      ''' Adjusts an exterior grille value by part: part 459 adds 5.75 and part 458 adds 2.5. PartID
      ''' holds one value, so at most one block applies, and any other part returns rc unchanged.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R88198(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Grille 1/2 Between Lights Exterior (R88198--4/9/2015 1:55:32 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      ' Example: rc "20" for part 459 returns 25.75.
      Dim bCheck As Boolean = (PartID = 459)
      If bCheck Then
          'Grille 1/2 Between Lights Add To 5.75
          sQuantity = "5.75"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' The error text and log use the adjustment's own number, 88193, not the 88198 in
              ' the function name.
              rc = String.Format(Me.m_sError, "88193", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(88193, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "5.75")
      End If

      bCheck = (PartID = 458)
      If bCheck Then
          'Grille 1/2 Horizontal Rails (Top Rail Joined) exterior Add To 2.5
          sQuantity = "2.5"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' Part 458 example: rc "20" returns 22.5; an empty rc returns the 88196 error text.
              rc = String.Format(Me.m_sError, "88196", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(88196, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "2.5")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Interior counterpart of R88198 with smaller amounts: part 459 adds 2.5 and part 458 adds
      ''' 1.375, so rc "20" for part 458 gives 21.375.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R88199(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Grille 1/2 Between Lights Interior (R88199--4/9/2015 1:56:29 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = (PartID = 459)
      If bCheck Then
          'Grille 1/2 Between Lights Add To 2.5
          sQuantity = "2.5"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "88195", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(88195, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "2.5")
      End If

      bCheck = (PartID = 458)
      If bCheck Then
          'Grille 1/2 Horizontal Rails (Top Rail Joined) interior Add To 1.375
          sQuantity = "1.375"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "88197", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(88197, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "1.375")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Chooses which width rule builds rc for this glass, based on the operating-panel answer and
      ''' the part. Both helpers overwrite rc with a value fetched from the current assembly, so the
      ''' value passed in is discarded on either path.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R70143(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Glass Interior Slider 3Lite (R70143--7/16/2010 12:00:00 AM)
      oRule.SetMainProperties(85517, 0, 0, 0, 0, 0)
      ' True when the answer is neither center-panel choice; the next two lines widen it to
      ' center-panel units whose part is not the one matching that side (535 for left, 537 for
      ' right).
      Dim bCheck As Boolean = Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
      bCheck = (bCheck AndAlso Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right"))
      If Not bCheck Then bCheck = (PartID <> 535 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
      If Not bCheck Then bCheck = (PartID <> 537 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
      ' R85517 starts from the sash width, so the rc passed in here is replaced.
      If bCheck Then rc = GetWindowPartInstructionValue_Case15_R85517(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

      oRule.SetMainProperties(85519, 0, 0, 0, 0, 0)
      ' Complement of the test above: part 535 with center-left or part 537 with center-right.
      ' When the answer reads the same on every call, exactly one of R85517 and R85519 runs.
      bCheck = (PartID = 535 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
      If Not bCheck Then bCheck = (PartID = 537 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eUnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
      If bCheck Then rc = GetWindowPartInstructionValue_Case15_R85519(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

  Return rc
  End Function

      ''' <summary>
      ''' Replaces rc with the current assembly's Slider Sash Width value, then applies at most one
      ''' series-based deduction, because the three series groups share no IDs.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R85517(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Sash Relationship Width (R85517--11/1/2010 12:59:11 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = True
      If bCheck Then
          'Get Other Assembly Instruction Value of Sash Relationship Width Add To GLASS SLIDER 3LITE - OPERATING - Width
          sQuantity = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
          rc = sQuantity
          ' The log entry records the fetched width before any deduction, under rule 70139.
          Me.AddHistoryLogEntryVirtualFunctionRule(70139, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eDetermineValue, BomHistoryTargets.eDetermineValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
      End If

      ' Series 5 or 21 subtract 1.25, so a sash width of 30 becomes 28.75.
      bCheck = (winProps.iSeriesID = 5)
      If Not bCheck Then bCheck = winProps.iSeriesID = 21
      If bCheck Then
          'GLASS SLIDER 3LITE - OPERATING - Width Subtract From 1.25
          sQuantity = "1.25"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' If the fetched width came back empty, rc becomes the 70140 error text instead of a
              ' number, and later blocks leave that text alone.
              rc = String.Format(Me.m_sError, "70140", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(70140, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "1.25")
      End If

      ' Series 4 or 22 subtract 2, so 30 becomes 28.
      bCheck = (winProps.iSeriesID = 4)
      If Not bCheck Then bCheck = winProps.iSeriesID = 22
      If bCheck Then
          'GLASS SLIDER 3LITE - INTERIOR - FIXED - Width Subtract From 2
          sQuantity = "2"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "70144", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(70144, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "2")
      End If

      ' Series 2, 19, 6, 23 or 24 subtract 3.25, so 30 becomes 26.75; any other series returns the
      ' fetched width unchanged.
      bCheck = (winProps.iSeriesID = 2)
      If Not bCheck Then bCheck = winProps.iSeriesID = 19
      If Not bCheck Then bCheck = winProps.iSeriesID = 6
      If Not bCheck Then bCheck = winProps.iSeriesID = 23
      If Not bCheck Then bCheck = winProps.iSeriesID = 24
      If bCheck Then
          'GLASS SLIDER 3LITE - FIXED - Width Subtract From 3.25
          sQuantity = "3.25"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "70145", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(70145, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "3.25")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Always replaces rc with the current assembly's Slider Glass Width and adds 2, so a glass
      ''' width of 24.5 gives 26.5.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R85519(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Glass Relationship Width (R85519--11/1/2010 12:59:19 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = True
      If bCheck Then
          'Glass Relationship Width To GLASS SLIDER 3LITE - OPERATING - Width Add To 2
          sQuantity = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
          rc = sQuantity
          ' The 85518 log entry holds the fetched width before the addition; the 85520 entry below
          ' holds the sum.
          Me.AddHistoryLogEntryVirtualFunctionRule(85518, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eDetermineValue, BomHistoryTargets.eDetermineValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Width")
          sQuantity = "2"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              ' An empty fetched width yields the 85520 error text instead of a sum.
              rc = String.Format(Me.m_sError, "85520", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(85520, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "2")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Parts 452 and 453 lose 0.0625, so 12 becomes 11.9375; other parts return rc unchanged.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R89797(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Grille 1/16 Rails Horizontal Exterior (R89797--11/13/2017 11:54:09 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = (PartID = 452)
      If Not bCheck Then bCheck = (PartID = 453)
      If bCheck Then
          'Subtract larger grille depth for raised scf 189 rev3: Make horiz rales to acco for extra grille depth
          sQuantity = "0.0625"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "89796", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(89796, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "0.0625")
      End If

  Return rc
  End Function

      Private Function GetWindowPartInstructionValue_Case15_R66898(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Grille Rail Width (R66898--5/12/2010 3:35:24 PM)
      Dim sQuantity As String = String.Empty

      ' Parts 288 and 403 start from the current assembly's Slider Sash Width; for any other part,
      ' the caller's rc is the starting value for the helpers below.
      Dim bCheck As Boolean = (PartID = 288)
      If Not bCheck Then bCheck = PartID = 403
      If bCheck Then
          sQuantity = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
          rc = sQuantity
          Me.AddHistoryLogEntryVirtualFunctionRule(66891, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eDetermineValue, BomHistoryTargets.eDetermineValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
      End If

      ' Assemblies 172 to 175 on a Mirgation base product type go to R85740 for deductions; this
      ' test uses iBasePType, while R73970 uses iPType.
      bCheck = (AssemblyID = 172 AndAlso winProps.iBasePType = ProductTypes.Mirgation)
      If Not bCheck Then bCheck = (AssemblyID = 174 AndAlso winProps.iBasePType = ProductTypes.Mirgation)
      If Not bCheck Then bCheck = (AssemblyID = 173 AndAlso winProps.iBasePType = ProductTypes.Mirgation)
      If Not bCheck Then bCheck = (AssemblyID = 175 AndAlso winProps.iBasePType = ProductTypes.Mirgation)
      If bCheck Then
          'Include Operating Panel 3 Subtract From GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R85740(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

      ' Complement of the test above: it holds for any non-Mirgation base type and for Mirgation
      ' units outside assemblies 172 to 175. Exactly one of R85740 and R85752 runs.
      bCheck = winProps.iBasePType <> ProductTypes.Mirgation
      If Not bCheck Then
          bCheck = (AssemblyID <> 172 AndAlso winProps.iBasePType = ProductTypes.Mirgation)
          bCheck = (bCheck AndAlso AssemblyID <> 174)
          bCheck = (bCheck AndAlso AssemblyID <> 173)
          bCheck = (bCheck AndAlso AssemblyID <> 175)
      End If
      If bCheck Then
          'Include Operating Panel 3 Add To GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R85752(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Passes rc through a chain of series-dependent helpers and then a part-dependent deduction,
      ''' each working on the previous step's result.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R85740(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Grille Rail Width (R85740--11/1/2010 1:37:17 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      ' The series groups overlap, so several helpers can run in turn: series 5 and 21 go through
      ' R85742, R88323 and R85745; series 4 and 22 through R85742 and R85745; series 2, 19, 6, 23
      ' and 24 through R85750 only.
      Dim bCheck As Boolean = (winProps.iSeriesID = 5)
      If Not bCheck Then bCheck = winProps.iSeriesID = 4
      If Not bCheck Then bCheck = winProps.iSeriesID = 21
      If Not bCheck Then bCheck = winProps.iSeriesID = 22
      If bCheck Then
          'GLASS SUBREAT 3 Subtract From GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R85742(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

      ' For series 5 in assembly 172, a sash width of 30 reaches this call as 30.125 after R85742
      ' and leaves it as 29.375.
      bCheck = (winProps.iSeriesID = 5)
      If Not bCheck Then bCheck = winProps.iSeriesID = 21
      If bCheck Then
          'Include Grille Spacer Width Subtract From GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R88323(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

      bCheck = (winProps.iSeriesID = 4)
      If Not bCheck Then bCheck = winProps.iSeriesID = 5
      If Not bCheck Then bCheck = winProps.iSeriesID = 22
      If Not bCheck Then bCheck = winProps.iSeriesID = 21
      If bCheck Then
          'GLASS SUBREAT Subtract From GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R85745(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

      bCheck = (winProps.iSeriesID = 2)
      If Not bCheck Then bCheck = winProps.iSeriesID = 19
      If Not bCheck Then bCheck = winProps.iSeriesID = 6
      If Not bCheck Then bCheck = winProps.iSeriesID = 23
      If Not bCheck Then bCheck = winProps.iSeriesID = 24
      If bCheck Then
          'GLASS SUBREAT 3 Subtract From GLASS SLIDER 3LITE - OPERATING - Width
          rc = GetWindowPartInstructionValue_Case15_R85750(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
      End If

      ' Parts 288 and 403 then subtract 0.125 from whatever the series helpers produced. For
      ' series 4, 5, 21 and 22, this cancels the 0.125 added by R85742, leaving only the R88323
      ' and R85745 effects.
      bCheck = PartID = 288
      If Not bCheck Then bCheck = (PartID = 403)
      If bCheck Then
          'Adjust Subtract From 0.125
          sQuantity = "0.125"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "85739", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(85739, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "0.125")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Adds 0.125 to rc unconditionally, so 30 becomes 30.125; an empty rc becomes the 85743
      ''' error text.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R85742(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: GLASS SUBREAT 3 (R85742--11/1/2010 1:34:36 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = True
      If bCheck Then
          '0.125 Add To 0.125
          sQuantity = "0.125"
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum + val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "85743", "add to")
          End If
          AddHistoryLogEntryStandardValueRule(85743, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAddToExistingValue, BomHistoryTargets.eDetermineValue, "0.125")
      End If

  Return rc
  End Function

      ''' <summary>
      ''' Subtracts 0.75 only for assemblies 172 and 173. R85740 also reaches this function for
      ''' assemblies 174 and 175, and there rc comes back unchanged.
      ''' </summary>
      Private Function GetWindowPartInstructionValue_Case15_R88323(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal InstructionID As Int32, ByVal rc As String _
      , ByVal oRule As BOMRule _
      , ByVal gaProps As GrilleAppInfo_WNPIV15 _
      , ByVal winProps As WindowInfo_WNPIV15 _
      , ByVal oAttributes As BOMLookupRoutineAttributes) As String

          'BOM Interview: Subtract Grille Spacer Width 2LITE (R88323--3/22/2013 6:04:41 PM)
      Dim sQuantity As String = String.Empty
      Dim sum As Single = 0
      Dim val As Single = 0

      Dim bCheck As Boolean = AssemblyID = 173
      If Not bCheck Then bCheck = AssemblyID = 172
      If bCheck Then
          'subtract Grille Spacer Width 2LITE Subtract From 0.75
          sQuantity = "0.75"
          ' Example: 30.125 becomes 29.375; a non-numeric rc from an earlier step passes through
          ' untouched.
          If FormatAsSingle(rc, sum) Then
              If FormatAsSingle(sQuantity, val) Then
              sum = sum - val
              rc = SingleToString(sum)
              Else
                  rc = sQuantity
              End If
          ElseIf rc.Length = 0 Then
              rc = String.Format(Me.m_sError, "88322", "subtract from")
          End If
          AddHistoryLogEntryStandardValueRule(88322, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubractFromExistingValue, BomHistoryTargets.eDetermineValue, "0.75")
      End If

  Return rc
  End Function


  '! End Generated Code	
End Class
