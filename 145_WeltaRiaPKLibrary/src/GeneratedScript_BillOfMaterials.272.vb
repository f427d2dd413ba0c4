' Computes bill-of-materials instruction values for a window, with one private function for each
' instruction case, and each returns a string as the rule result. Every case function first
' attaches the window, its parent wrapping and its grille application to a BOMRule, then applies
' its rules in source order, so a later matching rule overwrites or adjusts the value an earlier
' one left. Arithmetic steps parse the running string with FormatAsSingle, apply a fixed constant
' and turn the result back into text with SingleToString. Each applied rule is recorded through an
' AddHistoryLogEntry call carrying its rule number. Case 623 splits into helper functions that
' take the running value and return it adjusted.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.DataAccessInterface
Imports PKEngine = WeltaRia.VSAPKLibrary
Imports System
Imports System.Reflection

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region " NonCS Instruction Functions "

	''' <summary>
	''' Returns the backend name of the current answer to the Screen Handle Model question in the
	''' Screen group, with no condition deciding whether it applies.
	''' </summary>
	Private Function GetWindowInstructionValue_Case982(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		' The wrapping and grille are read from the window before they are attached to the rule,
		' so SourceWindow must not be Nothing or this line throws.
		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

		Dim sAnswer As String = String.Empty

 		' Bundles the window and assembly into the attribute object that the lookup routines read.
 		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		If True Then
sAnswer = GetWindowQuestionCurrentAnswerBackendName(oAttributes, "Screen", "Screen Handle Model")
			retval = sAnswer
			' The history entry records rule 74202, the value it returned and the group and
			' question names passed to the lookup.
			AddHistoryLogEntryVirtualFunctionRule(74202, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Get Question Current Answer Backend Name (Window)", New String(1) {"Screen", "Screen Handle Model"})
		End If
		Return retval
	End Function
	Private Function GetWindowInstructionValue_Case936(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

		Dim sAnswer As String = String.Empty

        ' Holds the window properties for this case: the series ID, the cached question answers
        ' and the custom-condition flag that is filled on demand.
        Dim winProps As WindowInfo_WNAIV936 = New WindowInfo_WNAIV936(aWindow)
		
 		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The IsClientA9615 custom condition is evaluated only for series 5 or 21. The CFNotSet
		' flag makes that evaluation happen at most once per winProps instance. For other series
		' CF_IsClientA9615 keeps whatever value the constructor gave it.
		If winProps.iSeriesID = 5 Then
if winProps.CFNotSet_IsClientA9615 = True Then
winProps.CF_IsClientA9615 = CustomCondition("IsClientA9615", New CustomBOMValueConditionParam(oAttributes))
winProps.CFNotSet_IsClientA9615 = False
End If
							End If
if winProps.iSeriesID = 21 Then
if winProps.CFNotSet_IsClientA9615 = True Then
winProps.CF_IsClientA9615 = CustomCondition("IsClientA9615", New CustomBOMValueConditionParam(oAttributes))
winProps.CFNotSet_IsClientA9615 = False
End If
							End If
' Series 5 or 21 with the client flag set gives Renaissance; otherwise the value stays empty
' unless the next rule matches.
if (winProps.iSeriesID = 5 AndAlso winProps.CF_IsClientA9615 = True) OrElse (winProps.iSeriesID = 21 AndAlso winProps.CF_IsClientA9615 = True) Then
sAnswer = "Renaissance"
			retval = sAnswer
			AddHistoryLogEntryStandardValueRule(72367, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Renaissance")
		End If


' Rule 81834 is made current on oRule before its condition reads the Product Branding answer
' through CSRuleVariableValue.
oRule.SetMainProperties(81834, 0, 936, 0, 0, 0)

    ' Series 2, 19, 23 or 24 with Product Branding Nuance gives Odyssey. These series do not
    ' overlap 5 and 21, so at most one of the two values is set, and any other window returns an
    ' empty string.
    if (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance") OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance") OrElse (winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance")  Then
sAnswer = "Odyssey"
			retval = sAnswer
			AddHistoryLogEntryStandardValueRule(81834, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Odyssey")
		End If
		Return retval
	End Function
	''' <summary>
	''' Computes a height through a chain of deductions. Sliding base types start from the frame
	''' height and all others from the current assembly's Panel Height, and 0.0625 is then taken off
	''' either result.
	''' </summary>
	Private Function GetWindowInstructionValue_Case623(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

'Get the value

		Dim sAnswer As String = String.Empty
 Dim sValue As String = String.Empty
 Dim sRuleAction As String = String.Empty
 Dim dOrigValue As Single = 0
 Dim dValue As Single = 0
 Dim dFactor As Single = 0

        Dim winProps As WindowInfo_WNAIV623 = New WindowInfo_WNAIV623(aWindow)
		
 		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


'Subtract


      If string.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
' The two tests are exact complements: either the base type is empty or lacks "Sliding" (compared
' without regard to case), or it contains it. So exactly one helper runs, and its result replaces
' the empty retval.
retval = GetWindowInstructionValue_Case623_R66775(AssemblyID,InstructionID,retval,oRule,winProps,oAttributes)
      End If

      If not string.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
retval = GetWindowInstructionValue_Case623_R66777(AssemblyID,InstructionID,retval,oRule,winProps,oAttributes)
      End If



' The final 0.0625 deduction runs for every window. Example: a non-sliding inswing window with
' panel height 30 gives 30 - 0.25 = 29.75 from the helper, then 29.6875 here.
If True Then
          sValue = "0.0625"
         ' The same subtraction pattern repeats through the file. A numeric value is reduced. A
         ' constant that fails to parse replaces the value. An empty value becomes the m_sError
         ' message carrying the rule number and the verb. A non-empty, non-numeric value passes
         ' through unchanged.
         If FormatAsSingle(retval, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               retval = SingleToString(dOrigValue)
            Else
               retval = sValue
            End If
         ElseIf retval.Length = 0 Then
	         retval = String.Format(m_sError, "74311", "subtract from")
         End If
         
         
' The history entry is written whether or not the subtraction succeeded, and it records the value
' left after this step.
AddHistoryLogEntryStandardValueRule(74311, retval , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "0.0625")
End If


    Return retval
End Function
''' <summary>
''' Non-sliding branch. Replaces the incoming rc with the current assembly's Panel Height
''' instruction value and takes 0.25 off. When Swing Orientation is Outswing it takes off another
''' 0.25, so the total deduction is 0.25 or 0.5.
''' </summary>
Private  Function GetWindowInstructionValue_Case623_R66775(ByVal AssemblyID As Integer,ByVal InstructionID As Integer, ByVal rc As String,  ByVal oRule as BOMRule,ByVal winProps as WindowInfo_WNAIV623,ByVal oAttributes as BOMLookupRoutineAttributes) As String
 Dim sValue As String = String.Empty
 Dim sOrigValue As String = String.Empty
 Dim dValue As Single = 0
 Dim dOrigValue As Single = 0


If True Then
 ' The incoming rc is discarded here; the starting point is the other assembly's instruction
 ' value, logged as rule 50584.
 rc = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly","Panel Height")
			AddHistoryLogEntryVirtualFunctionRule(50584, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Get Other Assembly Instruction Value", New String(1) {"Current Assembly","Panel Height"})
          sValue = "0.25"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "51049", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(51049, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "0.25")
End If


'Subtract


        oRule.SetMainProperties(57331, 0, 623, 0, 0, 0)

    ' Rule 57331 is made current just above, so the Swing Orientation answer is read under it.
    if Cstr(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation"))) = "Outswing" Then
          sValue = "0.25"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "57331", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(57331, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "0.25")
End If


    Return rc
End Function
''' <summary>
''' Sliding branch. Starts from the window's Frame Height and subtracts a series-specific amount,
''' then a sill allowance. It may then hand the value to the rule 72415 helper for a further
''' deduction.
''' </summary>
Private  Function GetWindowInstructionValue_Case623_R66777(ByVal AssemblyID As Integer,ByVal InstructionID As Integer, ByVal rc As String,  ByVal oRule as BOMRule,ByVal winProps as WindowInfo_WNAIV623,ByVal oAttributes as BOMLookupRoutineAttributes) As String
 Dim sValue As String = String.Empty
 Dim sOrigValue As String = String.Empty
 Dim dValue As Single = 0
 Dim dOrigValue As Single = 0


If True Then
 rc = GetWindowDimensionValue(oAttributes, "Frame Height")
			AddHistoryLogEntryVirtualFunctionRule(66776, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Get Dimension Value (Window)", New String(0) {"Frame Height"})
End If


    ' The tests for series 1, series 18 and the nine-series list don't overlap, so at most one of
    ' these three deductions applies. Series outside all of them keep the full frame height at
    ' this point.
    if winProps.iSeriesID = 1  Then
          sValue = "5"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "66781", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(66781, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "5")
End If

    if winProps.iSeriesID = 18  Then
          sValue = "3.875"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "68351", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(68351, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "3.875")
End If

    ' The 3.3125 deduction covers the nine listed series, including 21 to 24, which can also take
    ' the aluminum sill allowance below.
    if winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24  Then
          sValue = "3.3125"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "66925", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(66925, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "3.3125")
End If

        oRule.SetMainProperties(82806, 0, 623, 0, 0, 0)

    ' All PVC Sill triggers the 0.3125 deduction for any series, while Aluminum Sill does so only
    ' for series 21 to 24. Example: series 21, frame height 60 and Aluminum Sill give 60 - 3.3125
    ' = 56.6875, then 56.375 here, then 56.3125 after the caller's 0.0625.
    if Cstr(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type"))) = "All PVC Sill" OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill") OrElse (winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill") OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill")  Then
          sValue = "0.3125"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "82806", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(82806, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "0.3125")
End If


    ' Rule 72415 is made current with 0 in the third position, where the other rules in this case
    ' pass 623.
    oRule.SetMainProperties(72415, 0, 0, 0, 0, 0)

    ' All three answers must match before the extra deduction helper runs: Show Additional Options
    ' is Yes, Unit Type is Screen Only and DMA Screen Vintage is Pre 2005. AndAlso stops reading
    ' answers at the first mismatch.
    if Cstr(CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Condition, "Unit Type", "Show Additional Options  (Internal Only)"))) = "Yes" AndAlso Cstr(CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV6_UnitType_UnitTypeAnswer, RuleSections.Condition, "Unit Type", "Unit Type"))) = "Screen Only" AndAlso Cstr(CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_DMAScreenVintageAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV8_Screen_DMAScreenVintageAnswer, RuleSections.Condition, "Screen", "DMA Screen Vintage"))) = "Pre 2005"  Then
rc = GetWindowInstructionValue_Case623_R72415(AssemblyID,InstructionID,rc,oRule,winProps,oAttributes)
       End If

    Return rc
End Function
''' <summary>
''' Takes a further 0.5 off for series 4 or 5 only, and returns rc unchanged for any other series.
''' Series 4 and 5 are also in the 3.3125 list, so such a window loses 3.8125 from the frame height,
''' plus 0.3125 more when the sill is All PVC Sill.
''' </summary>
Private  Function GetWindowInstructionValue_Case623_R72415(ByVal AssemblyID As Integer,ByVal InstructionID As Integer, ByVal rc As String,  ByVal oRule as BOMRule,ByVal winProps as WindowInfo_WNAIV623,ByVal oAttributes as BOMLookupRoutineAttributes) As String
 Dim sValue As String = String.Empty
 Dim sOrigValue As String = String.Empty
 Dim dValue As Single = 0
 Dim dOrigValue As Single = 0


    if winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5  Then
          sValue = "0.5"
         If FormatAsSingle(rc, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue - dValue)
               rc = SingleToString(dOrigValue)
            Else
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
	         rc = String.Format(m_sError, "72414", "subtract from")
         End If
         
         
AddHistoryLogEntryStandardValueRule(72414, rc , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.RuleReturnValue, "0.5")
End If

    Return rc
End Function
	''' <summary>
	''' Returns the display name of the Screen Installation answer, except that base type 27
	''' replaces it with a single space.
	''' </summary>
	Private Function GetWindowInstructionValue_Case879(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

		Dim sAnswer As String = String.Empty

        Dim winProps As WindowInfo_WNAIV879 = New WindowInfo_WNAIV879(aWindow)
		
 		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		If True Then
sAnswer = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Screen", "Screen Installation")
			retval = sAnswer
			AddHistoryLogEntryVirtualFunctionRule(70370, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Get Question Current Answer Display Name (Window)", New String(1) {"Screen", "Screen Installation"})
		End If


' The space is a non-empty string, so this result differs from an empty answer returned by the
' lookup above.
if winProps.iBasePType = 27  Then
sAnswer = " "
			retval = sAnswer
			AddHistoryLogEntryStandardValueRule(72508, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, " ")
		End If
		Return retval
	End Function
	''' <summary>
	''' Takes the Frame Height after DecreaseWindowDimensionValue has applied 3 to it, then halves
	''' that value.
	''' </summary>
	Private Function GetWindowInstructionValue_Case242(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

'Get the value

		Dim sAnswer As String = String.Empty
 Dim sValue As String = String.Empty
 Dim sRuleAction As String = String.Empty
 Dim dOrigValue As Single = 0
 Dim dValue As Single = 0
 Dim dFactor As Single = 0

 		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


'GetAndDecrease


		If True Then
 sAnswer = DecreaseWindowDimensionValue(oAttributes,"Frame Height","3")
			retval = sAnswer
			AddHistoryLogEntryVirtualFunctionRule(26817, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Decrease Dimension Value (Window)", New String(1) {"Frame Height", "3"})

          sValue = "2"
         ' Follows the same parse pattern as the subtractions but divides. If the decreased value
         ' is 47, the result is 23.5. The divisor is the constant 2, so it is never zero here, and
         ' an empty value becomes the "divide by" error message.
         If FormatAsSingle(retval, dOrigValue) Then
            If FormatAsSingle(sValue, dValue) Then
               dOrigValue = (dOrigValue / dValue)
               retval = SingleToString(dOrigValue)
            Else
               retval = sValue
            End If
         ElseIf retval.Length = 0 Then
	         retval = String.Format(m_sError, "44593", "divide by")
         End If
         
         
AddHistoryLogEntryStandardValueRule(44593, retval , AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.RuleReturnValue, "2")
End If

    Return retval
End Function
	''' <summary>
	''' Chooses the screen mesh material code from the series and the Screen Mesh answer.
	''' </summary>
	Private Function GetWindowInstructionValue_Case845(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

		Dim sAnswer As String = String.Empty

        Dim winProps As WindowInfo_WNAIV845 = New WindowInfo_WNAIV845(aWindow)
		

oRule.SetMainProperties(69782, 0, 845, 0, 0, 0)

    ' AndAlso binds tighter than OrElse, so this reads as: series 18 with Fiberglass Mesh, or any
    ' series other than 18. Together with the next rule, exactly one of FIBERGLASS or ALUMINIUM is
    ' set for each window.
    if winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.Condition, "Screen", "Screen Mesh")) = "Fiberglass Mesh" OrElse winProps.iSeriesID <> 18  Then
sAnswer = "FIBERGLASS"
			retval = sAnswer
			AddHistoryLogEntryStandardValueRule(69782, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "FIBERGLASS")
		End If

' A separate rule number is made current before the second condition reads the mesh answer again.
oRule.SetMainProperties(69783, 0, 845, 0, 0, 0)

    if winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.Condition, "Screen", "Screen Mesh")) <> "Fiberglass Mesh"  Then
sAnswer = "ALUMINIUM"
			retval = sAnswer
			AddHistoryLogEntryStandardValueRule(69783, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "ALUMINIUM")
		End If
		Return retval
	End Function
	''' <summary>
	''' Looks up a screen quantity, using the Screen Option answer as the lookup key.
	''' </summary>
	Private Function GetWindowInstructionValue_Case644(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty

		Dim oRule As New BOMRule()
		Dim aWindow As AWindow = SourceWindow
		Dim aWrap As MIREVELWrapping = Nothing
		Dim aGrille As AGrilleApp = Nothing


		aWrap = aWindow.ParentWrapping
		aGrille = aWindow.Grilleapp

		oRule.Window = aWindow
		oRule.Wrapping = aWrap
		oRule.GrilleApp = aGrille

 Dim sLookupValue As String
		Dim sAnswer As String = String.Empty
sLookupValue = ""

        Dim winProps As WindowInfo_WNAIV644 = New WindowInfo_WNAIV644(aWindow)
		

oRule.SetMainProperties(53334, 0, 644, 0, 0, 0)

    if True Then
' The lookup table settings are placed on oRule after rule 53334 is made current and before the
' Screen Option answer is read as an Action variable.
oRule.SetLookupProperties(350, 397, "Screen Quantity")
sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.Action, "Screen", "Screen Option"))
' The engine's data access resolves the attribute for the option answer with the same 397
' identifier, passed here as a string. Whatever it returns, an empty string included, becomes the
' result.
sAnswer = CType(Me, PKEngine).DataAccess.LookupAttribute(sLookupValue, string.Empty, string.Empty, "397")
							
							retval = sAnswer
			AddHistoryLogEntryLookupTableRule(53334, retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.RuleReturnValue, "Screen Quantity")
		End If
		Return retval
	End Function

#End Region

End Class
