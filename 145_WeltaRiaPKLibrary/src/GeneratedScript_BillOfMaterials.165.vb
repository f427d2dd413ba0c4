' Builds the manufacturing-width value for assembly instruction case 14 as a string. It starts
' from a base dimension and applies a fixed sequence of conditional rules that add or subtract
' offsets. The main function creates one BOMRule and one WindowInfo_WNAIV14 per call and passes
' them, with the running result, into two helper functions that continue the same arithmetic. Each
' rule resets the shared BOMRule before testing its condition, and each rule that fires writes a
' history entry with the value it produced. Order matters because some steps replace the running
' value outright, discarding what earlier steps did.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.DataAccess.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "GetWindowInstructionValue_Case14 methods"

    ''' <summary>
    ''' Returns the width as text. That is either a number formatted by SingleToString, or, when a
    ''' step cannot do arithmetic, the non-numeric table text or an m_sError message. Later add or
    ''' subtract steps leave such text in place because it no longer parses, unless a later step
    ''' replaces the value outright.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case14(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim FirstValue As Single, SecondValue As Single
        FirstValue = 0
        SecondValue = 0
        Dim winProps As WindowInfo_WNAIV14
        Dim attributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim wrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        oWin = SourceWindow
        wrap = Nothing
        Dim grlapp As WeltaRia.AGrilleApp
        grlapp = Nothing

        ' The wrapping and grille app are read from the window only to fill in the BOMRule, which
        ' every later condition and both helpers receive.
        wrap = oWin.ParentWrapping
        grlapp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = wrap
        oRule.GrilleApp = grlapp
        Dim returnvalue As String = String.Empty
        Dim dummystring As String
        dummystring = ""
        rc = String.Empty
        Dim returnVal As Boolean
        ' winProps holds the question answers used in the conditions and the cached
        ' custom-condition results. It is created fresh in each call, so its cache flags and
        ' stored results belong to this call only.
        winProps = New WindowInfo_WNAIV14(oWin)
        attributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        returnVal = True
    ' returnVal is forced True, so the base value is always taken. rc starts as the windowset's
    ' Overall Frame Width, and the following adjustments work from it unless a later step replaces
    ' it.
    If returnVal Then
      returnvalue = GetWindowsetDimensionValue(attributes, "Overall Frame Width")
      rc = returnvalue
      AddHistoryLogEntryVirtualFunctionRule(19, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetDimensionValue, BomHistoryTargets.ManufacturingWidth, "Get Dimension Value (Windowset)", "Overall Frame Width")
    End If
    'MULLED- OVERALL SIZE OF EACH WINDOW +.125 FOR FIN DENTING
    oRule.SetMainProperties(61970, 0, 0, 0, 0, 0)
    ' A "Box to Box - Modular" mulling answer hands rc to the R61970 helper, whose result becomes
    ' rc. The rules below still run on that result.
    returnVal = (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Interior, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.none, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
    If returnVal Then
      rc = GetWindowInstructionValue_Case14_R61970(AssemblyID, InstructionID, rc, oRule, winProps, attributes)
    End If
    'FRAME HORIZONTAL WIDTH OFFSET (MULLED)    'FRAME HEIGHT OFFSET
    oRule.SetMainProperties(28557, 13, 14, 0, 0, 0)
    ' AndAlso binds tighter than OrElse, so this reads as (assembly 14 with a sill other than
    ' Handicapped) or any assembly 13. The sill answer is evaluated only for assembly 14.
    returnVal = ((AssemblyID = 14 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.Interior, winProps.QV4_Frame_SillTypeAnswer, RuleSections.none, "Frame", "Sill Type")) <> "Handicapped") OrElse AssemblyID = 13)
    If returnVal Then
      'subtract from  
      oRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")
      Dim attrValue As String
      attrValue = CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.Interior, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.Current, "Frame", "Frame Thickness"))
      Dim tableValue As String
      tableValue = String.Empty
      ' LookupAttribute returns text keyed by the frame thickness answer, so the result goes
      ' through the same parse check as rc below.
      tableValue = DataAccess.LookupAttribute(attrValue, String.Empty, String.Empty, "281")
      ' Arithmetic happens only when both rc and the table text parse as Single; for example, rc
      ' "36.5" with a table value "0.75" becomes 35.75. If rc parses but the table text does not,
      ' rc is replaced by that text. If rc does not parse, an empty rc becomes the m_sError
      ' message with the rule number and "subtract from", and a non-empty rc is kept unchanged.
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue - SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "28557", "subtract from")
      End If
      ' The history entry is written whenever the condition held, so it also records error or
      ' table text when no arithmetic took place.
      AddHistoryLogEntryLookupTableRule(28557, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractDimension, BomHistoryTargets.ManufacturingWidth, "Frame Horizontal Width Offset")
    End If
    'FRAME WIDTH
    returnVal = (winProps.iPType = ProductTypes.Other)
    ' For ProductTypes.Other, the running value is overwritten with the window's own Frame Width.
    ' This discards the overall width, any R61970 result and rule 28557, so only the rules after
    ' this point shape the result for that product type.
    If returnVal Then
      returnvalue = GetWindowDimensionValue(attributes, "Frame Width")
      rc = returnvalue
      AddHistoryLogEntryVirtualFunctionRule(49763, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetDimensionValue, BomHistoryTargets.ManufacturingWidth, "Get Dimension Value (Window)", "Frame Width")
    End If
    'FRAME HORIZONTAL WIDTH OFFSET    'FRAME THICKNESS DIFFERENCE (LEFT)
    oRule.SetMainProperties(53870, 124, 14, 0, 0, 0)
    ' Both branches require ProductTypes.Other and a Wood transom frame and differ only in
    ' assembly 79 or 124. The second branch, which evaluates the transom answer again, runs only
    ' when the first is False.
    returnVal = ((AssemblyID = 79 AndAlso winProps.iPType = ProductTypes.Other AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood") OrElse AssemblyID = 124 AndAlso winProps.iPType = ProductTypes.Other AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood")
    If returnVal Then
      'subtract from
      oRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")
      Dim attrValue As String
      attrValue = CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.Interior, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.Current, "Frame", "Frame Thickness"))
      Dim tableValue As String
      tableValue = String.Empty
      tableValue = DataAccess.LookupAttribute(attrValue, String.Empty, String.Empty, "281")
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue - SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "53870", "subtract from")
      End If
      AddHistoryLogEntryLookupTableRule(53870, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractDimension, BomHistoryTargets.ManufacturingWidth, "Frame Horizontal Width Offset")
    End If
    'FRAME THICKNESS DIFFERENCE (RIGHT)
    oRule.SetMainProperties(58532, 0, 14, 0, 0, 0)
    ' Rule 58532 is tried as four chains, each started only when returnVal is still False: 79 with
    ' structural and left, 124 with structural and right, then 79 and 124 each with structural and
    ' center. The first chain that ends True stops the rest.
    returnVal = ((AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood"))
    If returnVal Then
      ' Each custom condition is computed at most once per call. While its CFNotSet flag is set,
      ' CustomCondition is evaluated with the attributes and stored in the CF field, and the flag
      ' is cleared so the later chains and rule 58533 reuse the stored result.
      If winProps.CFNotSet_A11I681Cstructural Then
        winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
        winProps.CFNotSet_A11I681Cstructural = False
      End If
      returnVal = winProps.CF_A11I681Cstructural
    End If
    If returnVal Then
      If winProps.CFNotSet_A11I652Cleft Then
        winProps.CF_A11I652Cleft = CustomCondition("A11I652Cleft", New CustomBOMValueConditionParam(attributes))
        winProps.CFNotSet_A11I652Cleft = False
      End If
      returnVal = winProps.CF_A11I652Cleft
    End If
    ' Any False from the earlier chain, including a failed assembly or material test, lets this
    ' chain run. returnVal is recomputed here rather than combined with the previous result.
    If Not returnVal Then
      returnVal = (AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood")
      If returnVal Then
        If winProps.CFNotSet_A11I681Cstructural Then
          winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I681Cstructural = False
        End If
        returnVal = winProps.CF_A11I681Cstructural
      End If
      If returnVal Then
        If winProps.CFNotSet_A11I652Cright Then
          winProps.CF_A11I652Cright = CustomCondition("A11I652Cright", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I652Cright = False
        End If
        returnVal = winProps.CF_A11I652Cright
      End If
    End If
    If Not returnVal Then
      returnVal = (AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood")
      If returnVal Then
        If winProps.CFNotSet_A11I681Cstructural Then
          winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I681Cstructural = False
        End If
        returnVal = winProps.CF_A11I681Cstructural
      End If
      If returnVal Then
        If winProps.CFNotSet_A11I652Ccenter Then
          winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I652Ccenter = False
        End If
        returnVal = winProps.CF_A11I652Ccenter
      End If
    End If
    ' This center chain for assembly 124 is reached only when all three earlier chains ended
    ' False.
    If Not returnVal Then
      returnVal = (AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood")
      If returnVal Then
        If winProps.CFNotSet_A11I681Cstructural Then
          winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I681Cstructural = False
        End If
        returnVal = winProps.CF_A11I681Cstructural
      End If
      If returnVal Then
        If winProps.CFNotSet_A11I652Ccenter Then
          winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I652Ccenter = False
        End If
        returnVal = winProps.CF_A11I652Ccenter
      End If
    End If
    ' Table 294 is keyed by frame thickness like table 281, but here the looked-up value is added
    ' to rc rather than subtracted.
    If returnVal Then
      'add to
      oRule.SetLookupProperties(261, 294, "Frame Thickness Difference")
      Dim attrValue As String
      attrValue = CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.Interior, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.Current, "Frame", "Frame Thickness"))
      Dim tableValue As String
      tableValue = String.Empty
      tableValue = DataAccess.LookupAttribute(attrValue, String.Empty, String.Empty, "294")
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue + SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "58532", "add to")
      End If
      AddHistoryLogEntryLookupTableRule(58532, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddDimension, BomHistoryTargets.ManufacturingWidth, "Frame Thickness Difference")
    End If
    'FRAME THICKNESS DIFFERENCE (CENTER)
    oRule.SetMainProperties(58533, 0, 14, 0, 0, 0)
    ' Rule 58533 repeats the center chains for assemblies 79 and 124. A Wood-transom window whose
    ' structural and center conditions both hold therefore gets the table-294 value added in rule
    ' 58532 and again here.
    returnVal = ((AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood"))
    If returnVal Then
      If winProps.CFNotSet_A11I681Cstructural Then
        winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
        winProps.CFNotSet_A11I681Cstructural = False
      End If
      returnVal = winProps.CF_A11I681Cstructural
    End If
    If returnVal Then
      If winProps.CFNotSet_A11I652Ccenter Then
        winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(attributes))
        winProps.CFNotSet_A11I652Ccenter = False
      End If
      returnVal = winProps.CF_A11I652Ccenter
    End If
    ' Reached for any assembly other than 79, or when the 79 chain failed on material, structural
    ' or center.
    If Not returnVal Then
      returnVal = (AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Wood")
      If returnVal Then
        If winProps.CFNotSet_A11I681Cstructural Then
          winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I681Cstructural = False
        End If
        returnVal = winProps.CF_A11I681Cstructural
      End If
      If returnVal Then
        If winProps.CFNotSet_A11I652Ccenter Then
          winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(attributes))
          winProps.CFNotSet_A11I652Ccenter = False
        End If
        returnVal = winProps.CF_A11I652Ccenter
      End If
    End If
    If returnVal Then
      'add to
      oRule.SetLookupProperties(261, 294, "Frame Thickness Difference")
      Dim attrValue As String
      attrValue = CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV7_Frame_FrameThicknessAnswer", RuleVariableTypes.Interior, winProps.QV7_Frame_FrameThicknessAnswer, RuleSections.Current, "Frame", "Frame Thickness"))
      Dim tableValue As String
      tableValue = String.Empty
      tableValue = DataAccess.LookupAttribute(attrValue, String.Empty, String.Empty, "294")
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue + SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "58533", "add to")
      End If
      AddHistoryLogEntryLookupTableRule(58533, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddDimension, BomHistoryTargets.ManufacturingWidth, "Frame Thickness Difference")
    End If
    'FRAME WIDTH PREP HALF
    oRule.SetMainProperties(55271, 124, 14, 0, 0, 0)
    ' Same shape as rule 53870 but for a Welded PVC transom frame: assembly 79 or 124, each with
    ' ProductTypes.Other.
    returnVal = ((AssemblyID = 79 AndAlso winProps.iPType = ProductTypes.Other AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Welded PVC") OrElse AssemblyID = 124 AndAlso winProps.iPType = ProductTypes.Other AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV8_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Interior, winProps.QV8_Frame_TransomFrameMaterialAnswer, RuleSections.none, "Frame", "Transom Frame Material")) = "Welded PVC")
    If returnVal Then
      'CHANGED TO .25 PER OLDER CODE
      returnvalue = ".25"
      ' The constant ".25" parses, so only a non-numeric rc blocks the addition; for example, a
      ' Frame Width of "30" becomes 30.25.
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(returnvalue, SecondValue) Then
          FirstValue = FirstValue + SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = returnvalue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "55271", "add to")
      End If
      ' A standard-value history entry records the constant text instead of a lookup table name.
      AddHistoryLogEntryStandardValueRule(55271, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddDimension, BomHistoryTargets.ManufacturingWidth, ".25")
    End If
    returnVal = (winProps.iPType = ProductTypes.Other)
    If returnVal Then
      ' The Prep for BM deductions in R72644 apply only to ProductTypes.Other and run last. They
      ' act on the value built from the window's Frame Width at the earlier Other step.
      rc = GetWindowInstructionValue_Case14_R72644(AssemblyID, InstructionID, rc, oRule, winProps, attributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Continues the running value for mulled "Box to Box - Modular" units. It restarts from the
  ''' window's Frame Width, applies two .125 adjustments using the shared oRule, and returns a
  ''' string that replaces the caller's rc.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case14_R61970(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV14, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim FirstValue As Single, SecondValue As Single
    Dim returnvalue As String = String.Empty
    FirstValue = 0
    SecondValue = 0
    Dim returnVal As Boolean
    returnVal = True
    If returnVal Then
      ' The forced-True condition means the incoming rc, the windowset's Overall Frame Width, is
      ' always discarded here.
      returnvalue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = returnvalue
      AddHistoryLogEntryVirtualFunctionRule(26854, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetDimensionValue, BomHistoryTargets.ManufacturingWidth, "Get Dimension Value (Window)", "Frame Width")
    End If
    'FRAME HORIZONTAL WIDTH OFFSET (MULL-WELDPVCNOT NOTCHED)  FRAME SIZE ADJUSTMENTS
    oRule.SetMainProperties(60270, 13, 14, 0, 0, 0)
    ' Both branches require ProductTypes.QuadPlusOne. Assembly 14 also needs a sill other than
    ' Handicapped; assembly 13 does not.
    returnVal = ((AssemblyID = 14 AndAlso winProps.iPType = ProductTypes.QuadPlusOne AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.Interior, winProps.QV4_Frame_SillTypeAnswer, RuleSections.none, "Frame", "Sill Type")) <> "Handicapped") OrElse AssemblyID = 13 AndAlso winProps.iPType = ProductTypes.QuadPlusOne)
    If returnVal Then
      'add to
      returnvalue = ".125"
      ' Adds the constant .125 under the same parse rules as the caller; for example, a Frame
      ' Width of "30" becomes 30.125.
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(returnvalue, SecondValue) Then
          FirstValue = FirstValue + SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = returnvalue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "60270", "add to")
      End If
      AddHistoryLogEntryStandardValueRule(60270, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddDimension, BomHistoryTargets.ManufacturingWidth, ".125")
    End If
    'FRAME FRONT HORIZONTAL WIDTH  THIS IS IN THE MULL CODE (BUMP DIM)
    oRule.SetMainProperties(58522, 0, 14, 0, 0, 0)
    ' Uses the same assembly split as rule 60270 but tests for "No Hinges" on the sidelite instead
    ' of product type. A QuadPlusOne assembly 13 with No Hinges gets +.125 then -.125, so "30"
    ' goes to 30.125 and back to 30.
    returnVal = ((AssemblyID = 14 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.Interior, winProps.QV4_Frame_SillTypeAnswer, RuleSections.none, "Frame", "Sill Type")) <> "Handicapped" AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV6_Hardware_HingesonSideliteAnswer", RuleVariableTypes.Interior, winProps.QV6_Hardware_HingesonSideliteAnswer, RuleSections.none, "Hardware", "Hinges on Sidelite")) = "No Hinges") OrElse AssemblyID = 13 AndAlso CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV6_Hardware_HingesonSideliteAnswer", RuleVariableTypes.Interior, winProps.QV6_Hardware_HingesonSideliteAnswer, RuleSections.none, "Hardware", "Hinges on Sidelite")) = "No Hinges")
    If returnVal Then
      'CHANGED STANDARD VALUE FROM .25 TO .125 PER BUILDING STANDARDS
      'subtract from
      returnvalue = ".125"
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(returnvalue, SecondValue) Then
          FirstValue = FirstValue - SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = returnvalue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "58522", "subtract from")
      End If
      AddHistoryLogEntryStandardValueRule(58522, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractDimension, BomHistoryTargets.ManufacturingWidth, ".125")
    End If
    ' The caller applies rule 28557 and the later rules on top of this result.
    Return rc
  End Function

  ''' <summary>
  ''' Applies the two Prep for BM deductions, left then right, each taking 0.5 off the running
  ''' value. With both answered "Yes", 1 comes off in total, so "30.25" becomes 29.25.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case14_R72644(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV14, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim FirstValue As Single, SecondValue As Single
    Dim tableValue As String = String.Empty
    FirstValue = 0
    SecondValue = 0
    'FRAME THICKNESS ADJUSTMENTS
    oRule.SetMainProperties(66518, 0, 14, 0, 0, 0)
    Dim returnVal As Boolean
    ' The answer must equal the exact text "Yes"; any other answer, including an empty one, skips
    ' the deduction.
    returnVal = (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV9_Frame_PrepforBMLeftAnswer", RuleVariableTypes.Interior, winProps.QV9_Frame_PrepforBMLeftAnswer, RuleSections.none, "Frame", "Prep for BM (Left)")) = "Yes")
    If returnVal Then
      'subtract from
      tableValue = "0.5"
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue - SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "66518", "subtract from")
      End If
      AddHistoryLogEntryStandardValueRule(66518, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractDimension, BomHistoryTargets.ManufacturingWidth, "0.5")
    End If
    oRule.SetMainProperties(66520, 0, 14, 0, 0, 0)
    ' Rule 66520 does not depend on 66518; it subtracts from whatever rc holds after the left
    ' check, including text that no longer parses.
    returnVal = (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV10_Frame_PrepforBMRightAnswer", RuleVariableTypes.Interior, winProps.QV10_Frame_PrepforBMRightAnswer, RuleSections.none, "Frame", "Prep for BM (Right)")) = "Yes")
    If returnVal Then
      'subtract from
      tableValue = "0.5"
      If FormatAsSingle(rc, FirstValue) Then
        If FormatAsSingle(tableValue, SecondValue) Then
          FirstValue = FirstValue - SecondValue
          rc = SingleToString(FirstValue)
        Else
          rc = tableValue
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "66520", "subtract from")
      End If
      AddHistoryLogEntryStandardValueRule(66520, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractDimension, BomHistoryTargets.ManufacturingWidth, "0.5")
    End If
    ' The caller returns this value directly as the case 14 result.
    Return rc
  End Function

#End Region

End Class
