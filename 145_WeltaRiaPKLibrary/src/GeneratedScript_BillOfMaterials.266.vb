' Computes string values for bill-of-materials instructions on a window by running rules in a
' fixed order, where each matching rule overwrites the running result, so the last match wins. The
' Case methods take a source window, build a BOMRule from it, its parent wrapping and its grille
' app, and return one of three things: a constant, a question answer read through
' GetWindowQuestionCurrentStringValue, or a named CustomBOMValue result. The Case940 helpers
' instead receive the running result rc and a shared winProps, whose CFNotSet_ flags cache custom
' conditions so each one is computed at most once per winProps instance. Every value assignment is
' recorded with an AddHistoryLogEntry call that carries the rule id and the value set.
Imports System.Math
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Generated Code"

	''' <summary>
	''' Runs five rules in order on the incoming rc: an unconditional "C", then "D" if any of a
	''' chain of conditions holds, then "C" for three low-profile sill depths, then "C" for
	''' non-complete units, then "Z" for a fixed economy transom. Because the first rule is
	''' unconditional, the incoming rc value is always discarded and the result is always "C", "D"
	''' or "Z". For example, with sill type "Low Profile Sill" and depth "4 9/16"", the chain at the
	''' sill-type test sets "D", then the depth rule resets it to "C".
	''' </summary>
	Private Function GetWindowInstructionValue_Case940_R72624(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV940, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		' Forced to True, so the base value "C" is always applied before any conditional rule.
		bolEntryFound = True
		If bolEntryFound Then
			vv = "C"
			rc = vv
			AddHistoryLogEntryStandardValueRule(72623, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "C")
		End If

		' Loads oRule's main properties with rule id 72625 and 940 before the CSRuleVariableValue
		' calls in this rule, which all receive oRule.
		oRule.SetMainProperties(72625, 0, 940, 0, 0, 0)
		' Compares the numeric answer strictly: 9.5 matches, but exactly 9.25 does not and falls
		' through to the next test. CDbl throws if the returned string is not numeric.
		bolEntryFound = CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question_Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) > 9.25
		' Each If Not block runs only while nothing has matched yet, which makes the chain an OR.
		' Once one test is true, the later question reads and custom conditions are never
		' evaluated.
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Handicapped"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Granite (7 1/4"" only)"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Frame, "Hardware", "Hardware Type")) = "Multipoint Lock Installed"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Frame, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Frame, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active"
		End If
		If Not bolEntryFound Then
			' Lazy cache: the custom condition is computed only while its CFNotSet_ flag is True,
			' and the flag is then cleared. Any later method sharing this winProps reuses the
			' stored CF_ value instead of calling CustomCondition again.
			If winProps.CFNotSet_IsSlabCallWidth24 Then
				winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_IsSlabCallWidth24 = False
			End If
			bolEntryFound = winProps.CF_IsSlabCallWidth24
		End If
		If Not bolEntryFound Then
			If winProps.CFNotSet_IsSlabCallWidth42 Then
				winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_IsSlabCallWidth42 = False
			End If
			bolEntryFound = winProps.CF_IsSlabCallWidth42
		End If
		If Not bolEntryFound Then
			' A negative call height counts as a match on its own.
			bolEntryFound = winProps.DV8_CallHeightValue < 0
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question_Answer, winProps.QV9_Frame_ExteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside"
		End If
		If Not bolEntryFound Then
			bolEntryFound = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Plywood Sill"
		End If
		If Not bolEntryFound Then
			' A negative call width is the last alternative. If this is also false, rc keeps "C".
			bolEntryFound = winProps.DV10_CallWidthValue < 0
		End If
		If bolEntryFound Then
			vv = "D"
			rc = vv
			AddHistoryLogEntryStandardValueRule(72625, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "D")
		End If

		' Rule 80086 runs after the "D" rule, so it can turn a "D" back into "C".
		oRule.SetMainProperties(80086, 0, 940, 0, 0, 0)
		' AndAlso binds tighter than OrElse, so this reads as three alternatives, each pairing
		' "Low Profile Sill" with one sill depth. A low-profile sill with any other depth keeps
		' the "D" set above.
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_SillDepthAnswer", RuleVariableTypes.Question_Answer, winProps.QV11_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "4 9/16""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_SillDepthAnswer", RuleVariableTypes.Question_Answer, winProps.QV11_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "6 9/16""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_SillDepthAnswer", RuleVariableTypes.Question_Answer, winProps.QV11_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "5 13/16"" (w/ 1 1/4"" Extended Sill)" Then
			vv = "C"
			rc = vv
			AddHistoryLogEntryStandardValueRule(80086, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "C")
		End If

		oRule.SetMainProperties(73191, 0, 940, 0, 0, 0)
		' Any unit-type answer other than "Complete Unit", including an empty one, sets "C" and
		' overrides an earlier "D".
		If CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_UnitTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV12_UnitType_UnitTypeAnswer, RuleSections.Frame, "Unit Type", "Unit Type")) <> "Complete Unit" Then
			vv = "C"
			rc = vv
			AddHistoryLogEntryStandardValueRule(73191, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "C")
		End If

		oRule.SetMainProperties(79578, 0, 940, 0, 0, 0)
		' All five conditions must hold. Because this rule runs last, "Z" is final whenever it
		' matches. The product-type tests come first, so the question answers are read only for a
		' fixed transom.
		If winProps.iPType = ProductTypes.Transom AndAlso winProps.iBasePType = ProductTypes.Transom AndAlso winProps.iPConf = ProductConfigurations.Fixed AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_UnitTypeAnswer", RuleVariableTypes.Question_Answer, winProps.QV12_UnitType_UnitTypeAnswer, RuleSections.Frame, "Unit Type", "Unit Type")) = "Complete Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question_Answer, winProps.QV13_UnitType_CommodityDoorAnswer, RuleSections.Frame, "Unit Type", "Commodity Door")) = "Economy" Then
			vv = "Z"
			rc = vv
			AddHistoryLogEntryStandardValueRule(79578, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "Z")
		End If

		' Returns whichever rule matched last.
		Return rc
	End Function
	''' <summary>
	''' Keeps the incoming rc unless a rule matches, so the result is either "E" or the caller's
	''' value unchanged. Door and window product types match first, and the multipoint-handle custom
	''' condition is evaluated only when neither does.
	''' </summary>
	Private Function GetWindowInstructionValue_Case940_R74306(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV940, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		bolEntryFound = winProps.iPType = ProductTypes.Door
		If Not bolEntryFound Then
			bolEntryFound = winProps.iPType = ProductTypes.Window
		End If
		If Not bolEntryFound Then
			If winProps.CFNotSet_HasMultipointHandle Then
				winProps.CF_HasMultipointHandle = CustomCondition("HasMultipointHandle", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_HasMultipointHandle = False
			End If
			bolEntryFound = winProps.CF_HasMultipointHandle
		End If
		If bolEntryFound Then
			vv = "E"
			rc = vv
			' The history entry uses id 80089 even though no SetMainProperties call precedes this
			' block.
			AddHistoryLogEntryStandardValueRule(80089, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "E")
		End If

		' The cut-slab condition is evaluated whether or not the first block matched, and its
		' result is cached on winProps like the others.
		If winProps.CFNotSet_IsAnyWindowWithCutSlab Then
			winProps.CF_IsAnyWindowWithCutSlab = CustomCondition("IsAnyWindowWithCutSlab", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_IsAnyWindowWithCutSlab = False
		End If
		bolEntryFound = winProps.CF_IsAnyWindowWithCutSlab
		If bolEntryFound Then
			' Passes the current rc along. The nested rule overwrites it with "E", so a cut slab
			' forces "E" regardless of the first block.
			rc = GetWindowInstructionValue_Case940_R74307(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function
	''' <summary>
	''' Ignores the incoming rc and always returns "E", logging rule 74305. It is reached only
	''' through the cut-slab branch of R74306.
	''' </summary>
	Private Function GetWindowInstructionValue_Case940_R74307(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV940, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		bolEntryFound = True
		If bolEntryFound Then
			vv = "E"
			rc = vv
			AddHistoryLogEntryStandardValueRule(74305, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "E")
		End If

		Return rc
	End Function
	''' <summary>
	''' Returns a custom glass description answer for the window, read from a different panel
	''' question for sidelites than for every other product type.
	''' </summary>
	Private Function GetWindowInstructionValue_Case998(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		' Dereferences SourceWindow directly, so passing Nothing raises a NullReferenceException
		' before any rule runs.
		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		' winProps is built here only to read iPType for choosing the question.
		Dim winProps As WindowInfo_WNAIV998 = New WindowInfo_WNAIV998(oCurrentWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		Dim strCurrentCustomGlassDescription As String
		' The two conditions on iPType are complementary, so exactly one lookup runs and rc is
		' never left empty by skipping both. It can still be empty if the question itself has no
		' value.
		If winProps.iPType <> ProductTypes.Sidelite Then
			strCurrentCustomGlassDescription = GetWindowQuestionCurrentStringValue(oAttributes, "Door Panel", "Custom Glass Description")
			rc = strCurrentCustomGlassDescription
			' Logged as a virtual function rule, with the section and question names, rather than
			' as a standard value rule.
			AddHistoryLogEntryVirtualFunctionRule(75967, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "Get Question String Value (Window)", "Door Panel", "Custom Glass Description")
		End If

		If winProps.iPType = ProductTypes.Sidelite Then
			strCurrentCustomGlassDescription = GetWindowQuestionCurrentStringValue(oAttributes, "Sidelite Panel", "Custom Sidelite Glass Description")
			rc = strCurrentCustomGlassDescription
			AddHistoryLogEntryVirtualFunctionRule(75968, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "Get Question String Value (Window)", "Sidelite Panel", "Custom Sidelite Glass Description")
		End If

		Return rc
	End Function
	''' <summary>
	''' Always returns the constant "NO" and logs rule 75966. The window objects are set up the same
	''' way as in the other Case methods.
	''' </summary>
	Private Function GetWindowInstructionValue_Case999(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		' Forced to True, so the constant is unconditional.
		bolEntryFound = True
		If bolEntryFound Then
			vv = "NO"
			rc = vv
			AddHistoryLogEntryStandardValueRule(75966, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "NO")
		End If

		Return rc
	End Function
	''' <summary>
	''' Always returns "Yes", written in mixed case, unlike the upper-case "NO" and "YES" returned
	''' by the other Case methods. Logs rule 66082.
	''' </summary>
	Private Function GetWindowInstructionValue_Case732(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		bolEntryFound = True
		If bolEntryFound Then
			vv = "Yes"
			rc = vv
			AddHistoryLogEntryStandardValueRule(66082, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "Yes")
		End If

		Return rc
	End Function
	''' <summary>
	''' Returns whatever the custom BOM routine "GetQualityControlDescription1" produces for this
	''' window and assembly, unchanged. It is logged as custom function rule 82450.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1059(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim strCustomBOMValue As String
		' The attributes carry SourceWindow and AssemblyID, and the custom routine receives them
		' through CustomBOMValueParam.
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		Dim bolEntryFound As Boolean
		bolEntryFound = True
		If bolEntryFound Then
			strCustomBOMValue = CustomBOMValue("GetQualityControlDescription1", New CustomBOMValueParam(oAttributes))
			rc = strCustomBOMValue
			AddHistoryLogEntryCustomFunctionRule(82450, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "GetQualityControlDescription1")
		End If

		Return rc
	End Function
	''' <summary>
	''' Same pattern as Case1059, but calls "GetQualityControlDescription2" and logs id 82451.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1060(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim strCustomBOMValue As String
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		Dim bolEntryFound As Boolean
		bolEntryFound = True
		If bolEntryFound Then
			strCustomBOMValue = CustomBOMValue("GetQualityControlDescription2", New CustomBOMValueParam(oAttributes))
			rc = strCustomBOMValue
			AddHistoryLogEntryCustomFunctionRule(82451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "GetQualityControlDescription2")
		End If

		Return rc
	End Function
	''' <summary>
	''' Same pattern as Case1059, but calls "GetQualityControlDescription3" and logs id 82452.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1061(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim strCustomBOMValue As String
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		Dim bolEntryFound As Boolean
		bolEntryFound = True
		If bolEntryFound Then
			strCustomBOMValue = CustomBOMValue("GetQualityControlDescription3", New CustomBOMValueParam(oAttributes))
			rc = strCustomBOMValue
			AddHistoryLogEntryCustomFunctionRule(82452, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "GetQualityControlDescription3")
		End If

		Return rc
	End Function
	''' <summary>
	''' Starts from "NO" and switches to "YES" only when both the internal-options question and the
	''' repair-reship question are answered exactly "Yes". Any other answer, including an empty one,
	''' leaves "NO".
	''' </summary>
	Private Function GetWindowInstructionValue_Case1125(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oRule As BOMRule

		' By default, these objects will always be derived from the source window
		Dim oCurrentWindow As WeltaRia.AWindow = SourceWindow
		Dim oCurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oCurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

		oCurrentWrapping = oCurrentWindow.ParentWrapping
		oCurrentGrilleApp = oCurrentWindow.Grilleapp

		' Now initialize the current BOMRule object
		oRule = New BOMRule
		oRule.Window = oCurrentWindow
		oRule.Wrapping = oCurrentWrapping
		oRule.GrilleApp = oCurrentGrilleApp

		Dim sValue As String = String.Empty
		Dim winProps As WindowInfo_WNAIV1125 = New WindowInfo_WNAIV1125(oCurrentWindow)
		Dim vv As String = String.Empty
		Dim bolEntryFound As Boolean
		' Unconditional default, so the method never returns an empty string.
		bolEntryFound = True
		If bolEntryFound Then
			vv = "NO"
			rc = vv
			AddHistoryLogEntryStandardValueRule(88360, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "NO")
		End If

		' Sets rule id 88362 and 1125 on oRule before both question reads that receive it.
		oRule.SetMainProperties(88362, 0, 1125, 0, 0, 0)
		' AndAlso short-circuits, so the repair-reship answer is read only when the first answer
		' is "Yes". The string comparison is case-sensitive under VB's default Option Compare
		' Binary.
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Question_Answer, winProps.QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Frame, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_RepairReshipAnswer", RuleVariableTypes.Question_Answer, winProps.QV3_UnitType_RepairReshipAnswer, RuleSections.Frame, "Unit Type", "Repair Reship")) = "Yes" Then
			vv = "YES"
			rc = vv
			AddHistoryLogEntryStandardValueRule(88362, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BOMValueSet, BomHistoryTargets.SourceInstruction, "YES")
		End If

		Return rc
	End Function

#End Region


End Class
