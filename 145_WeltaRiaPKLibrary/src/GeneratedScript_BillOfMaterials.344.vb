Imports System.Drawing
Imports System.Windows.Forms
Imports System
Imports System.Data
Imports System.Convert
Imports ZALDETIA.Interface
Imports ZALDETIA.DataAccess.SQLServer
''' <summary>
''' Contains the generated code for the NonCS Bill of Materials Script ("BillOfMaterials") in NonCS_BillOfMaterials.shc
''' </summary>
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials


#Region "'GetNonSCMWindowInstructionValue' Function Generated Code"

#Region "Case 752 (PVCSQ - WN)"

  ''' <summary>
  ''' Inner function to calculate replacement characters for instruction in case 752 (PVCSQ - WN)
  ''' </summary>

  Private Function GetWindowInstructionValue_Case752(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    'We are in the most generic window looping function for the case 752 (PVCSQ - WN).
    Dim rc As String = String.Empty
    ' Assign all variables that are generic to the loop
    Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
    ' The wrapping and grille app are read once here and handed to the rule object and the helper
    ' info classes, so every case below works from the same snapshot of this window.
    Dim pWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim pGrilleApp As WeltaRia.AGrilleApp = Nothing
    pWrapping = CurrentWindow.ParentWrapping
    pGrilleApp = CurrentWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = CurrentWindow
    oRule.Wrapping = pWrapping
    oRule.GrilleApp = pGrilleApp


    'Declare Variables for SmartCode CYA and Custom BOM Sequences
    Dim sSmartCode As String = String.Empty

    Dim gaProps As New GrilleAppInfo_WNAIV752(pGrilleApp)
    'We assume that the windows in each assembly may have different properties
    Dim winProps As New WindowInfo_WNAIV752(CurrentWindow)
    ' The same attributes object feeds the custom size routine, the question lookups and every
    ' helper, so they all look up this window in this assembly.
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    'Case 752-1 (PVCSQ - WN)
    'If the ProductSeries proudct is O 1 M K B PM L 
    If winProps.iSeriesID = 1 Then
      'this shows where in the BOM syfter the query comes and what it is
      sSmartCode = "T"
      ' This is an assignment, not an append. When several series cases match, the last one wins.
      rc = sSmartCode
      ' The history entry is written after rc is set, so it logs the value this rule produced
      ' under the rule's own ID.
      AddHistoryLogEntryStandardValueRule(66864, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-1 (PVCSQ - WN)

    'Case 752-2 (PVCSQ - WN)
    'If the ProductSeries elongate product is K D T
    If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
      'adds the value B this case to BOM Instruction at Template1 Instruction Sequence 72989
      sSmartCode = "B"
      ' Series 6 also reaches Case 752-4 when the door model is "Select". That later assignment
      ' replaces this "B", so the result is "S".
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(66874, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-2 (PVCSQ - WN)

    'Case 752-3 (PVCSQ - WN)
    'IF the product series is Z
    If winProps.iSeriesID = 18 Then
      'adds the letter L to the BOM 
      sSmartCode = "L"
      rc = sSmartCode
      'showing the history of what the product is adding into the bom number
      AddHistoryLogEntryStandardValueRule(66877, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-3 (PVCSQ - WN)

    'Case 752-4 (PVCSQ - WN)
    'This BOM rule only looks at the ProductLine of the unit in order to determine PType values
    oRule.SetMainProperties(66867, 0, 752, 0, 0, 0)
    ' AndAlso binds tighter than OrElse, so each series test is paired only with its own answer
    ' test. Because of short-circuiting, the question is only evaluated for series 5, 6 and 21.
    If winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Standard" _
      OrElse winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Oreana" _
      OrElse winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Component, "Garden", "Door Model")) = "Select" _
      OrElse winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Classic" _
      OrElse winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Standard" _
      OrElse winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Oreana" Then
      'adds the letter S (Standard) to the Instruction string at Template 1 Instruction 74524
      sSmartCode = "S"
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(66867, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-4 (PVCSQ - WN)

    'Case 752-5 (PVCSQ - WN)
    'This BOM rule only looks at the ProductLine of the unit in order to determine PType values
    oRule.SetMainProperties(66887, 0, 752, 0, 0, 0)
    ' SetMainProperties is called just before this test so the rule variable lookup is tied to
    ' rule 66887 and not to the previous rule.
    If winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Omega" _
      OrElse winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Omega" _
      OrElse winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Omega" Then
      'adds the letter O (Omega) to the Instruction string at Template 1 Instruction 74524
      sSmartCode = "O"
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(66887, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-5 (PVCSQ - WN)

    'Case 752-6 (PVCSQ - WN)
    'This BOM rule only looks at the ProductLine of the unit in order to determine PType values
    oRule.SetMainProperties(66869, 0, 752, 0, 0, 0)
    ' The Nuance and Omega branding answers cannot both hold at once, so at most one of Case 752-5
    ' and Case 752-6 assigns.
    If winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Nuance" _
      OrElse winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Nuance" _
      OrElse winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Component, "Unit Type", "Product Branding")) = "Nuance" Then
      'adds the letter N (Nuance) to the Instruction string at Template 1 Instruction 74524
      sSmartCode = "N"
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(66869, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-6 (PVCSQ - WN)

    'Case 752-7-1 (PVCSQ - WN) (obsolete)
    'IF ProductSeries is L M N 
    If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
      'adds the letter R to the BOM
      sSmartCode = "R"
      ' For series 4 this "R" is replaced by "D" in Case 752-7-2 when the door model is "Cambered
      ' Top" or "Round Top".
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(66868, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-7-1 (PVCSQ - WN) (obsolete)

    'Case 752-7-2 (PVCSQ - WN)
    'Retrieve the letter "D" when the Garden Door Model is "Cambered Top" or "Round Top"
    oRule.SetMainProperties(73092, 0, 752, 0, 0, 0)
    ' This case must run after Case 752-7-1 so the more specific door model letter overrides the
    ' series letter.
    If winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Component, "Garden", "Door Model")) = "Cambered Top" _
      OrElse winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, _
      New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Component, "Garden", "Door Model")) = "Round Top" Then
      'adds the letter D (Dome/Round Top/Cambered Top) to the Instruction string at Template 1 Instruction 74524
      sSmartCode = "D"
      rc = sSmartCode
      AddHistoryLogEntryStandardValueRule(73092, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment, BomHistoryTargets.Instruction, sSmartCode)

    End If 'Case 752-7-2 (PVCSQ - WN)

    'Case 752-8 (PVCSQ - WN)
    'Generates and returns the Size portion of the Stainless Steel Slider Part Number smart code
    If True Then
      ' This is the first step that appends. Every letter case above has to run before it so the
      ' size follows the single series letter. If no letter case matched, rc is still empty and
      ' holds only the size code.
      sSmartCode = CustomBOMValue("GenerateSliderSizeSmartCode", New CustomBOMValueParam(oAttributes))

      ' Example: series 4 with "Round Top" gives "R", then "D", and the size code is then appended
      ' after "D".
      rc &= sSmartCode

      ' The Addition entry logs the accumulated rc, that is the letter plus the size, not only the
      ' size code.
      AddHistoryLogEntryCustomFunctionRule(66865, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addition, BomHistoryTargets.Instruction, "GenerateSliderSizeSmartCode")
    End If 'Case 752-8 (PVCSQ - WN)


    'Case 752-8-2 (PVCSQ - WN)

    'CheckStandingSeamType Template 1 Instruction Sequence 72077
    oRule.SetMainProperties(72077, 0, 0, 0, 0, 0)
    ' This test and the one for rule 72075 compare the same unit type answer with = and <>. For a
    ' given answer only one of the two helpers runs.
    If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV5_UnitType_UnitTypeAnswer, RuleSections.Component, "Unit Type", "Unit Type")) = "Complete Unit" Then

      ' The helper receives rc and returns the new value. It may append to rc or replace it.
      rc = GetWindowInstructionValue_Case752_R72077(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If

    ' The rule ID is reset before this second evaluation so the lookup and logging belong to 72075
    ' and not to 72077.
    oRule.SetMainProperties(72075, 0, 0, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV5_UnitType_UnitTypeAnswer, RuleSections.Component, "Unit Type", "Unit Type")) <> "Complete Unit" Then
      rc = GetWindowInstructionValue_Case752_R72075(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

    End If

    'Case 752-10 (PVCSQ - WN)


    If winProps.iPType = ProductTypes.Parts Then
      'Retrieve value from its source parts vsa question Part Number of product type Parts template #1 instruction #72132
      sSmartCode = GetWindowQuestionCurrentStringValue(oAttributes, "Parts", "Part Number")
      ' For Parts products this replaces everything built so far with the entered part number.
      rc = sSmartCode
      AddHistoryLogEntryVirtualFunctionRule(74430, rc, AssemblyID, InstructionID, -1, -1, _
      BomHistoryActions.Assignment, BomHistoryTargets.Instruction, "Get Question String Value (Window)", "Parts", "Part Number")

    End If

    'Case 752-11 (PVCSQ - WN) Start
    'Retrieve value from its source window Deluxe Pull Handle or Standard Pull Handle (Sandard was retired) and use it as a parameter sent to the
    'smartcode "GeneratePullHandleSmartCode" used to find the pull handle corresponding value in the BOMMatrix
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then

      ' This runs last, so the pull handle rule sees the result of every earlier step, including
      ' the Parts assignment.
      rc = GetWindowInstructionValue_Case752_R89720(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

    End If 'Case 752-11 (PVCSQ - WN) End


    'Return the final calculated string
    Return rc
    '==================================
  End Function 'Case 752 (PVCSQ - WN)

  ''' <summary>
  ''' Inner function for rule 72077 of case 752 (PVCSQ - WN), used when the unit type is a complete unit
  ''' </summary>
  Private Function GetWindowInstructionValue_Case752_R72077(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    ' This is local to the helper. The caller's smart code value is not shared.
    Dim sSmartCode As String = String.Empty

    ' Series 1 and 18 are excluded here because they are handled by their own branches below.
    If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 _
      OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then

      ' The returned value replaces rc, so any later branch in this helper that matches can still
      ' overwrite it.
      rc = GetWindowInstructionValue_Case752_R67048(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

    End If

    If winProps.iSeriesID = 1 Then

      rc = GetWindowInstructionValue_Case752_R66871(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

    End If

    ' This branch assigns rather than appends, so the letter and size code built by the caller are
    ' discarded for series 18.
    If winProps.iSeriesID = 18 Then
      'Retrieve value from its source window question Internal Product SKU
      sSmartCode = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Internal Product SKU")
      rc = sSmartCode
      AddHistoryLogEntryVirtualFunctionRule(72358, rc, AssemblyID, InstructionID, -1, -1, _
      BomHistoryActions.Assignment, BomHistoryTargets.Instruction, "Get Question String Value (Window)", "Unit Type", "Internal Product SKU")

    End If

    ' This test is made last and on the base product type, so for any patio door unit the Internal
    ' Product SKU replaces whatever the series branches produced.
    If winProps.iBasePType = ProductTypes.PatioDoor Then
      'Retrieve value from its source window question Internal Product SKU
      sSmartCode = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Internal Product SKU")
      rc = sSmartCode
      AddHistoryLogEntryVirtualFunctionRule(72506, rc, AssemblyID, InstructionID, -1, -1, _
      BomHistoryActions.Assignment, BomHistoryTargets.Instruction, "Get Question String Value (Window)", "Unit Type", "Internal Product SKU")

    End If

    ' If no branch matched, the caller's rc comes back unchanged.
    Return rc
  End Function 'Case 752 (PVCSQ - WN) Rule 72077
#End Region

#End Region

End Class
