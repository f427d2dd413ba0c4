' Computes string values for window bill-of-materials instructions, one private function per
' instruction case, each starting from a default or looked-up value that later rules may overwrite
' or adjust in a fixed order. Each case builds a BOMRule for the source window with its wrapping
' and grille application, plus a WindowInfo_ object and lookup attributes, and passes them to
' helper functions named after rule numbers. Each helper takes the running rc and returns it,
' changed only when its conditions hold, so the last matching rule wins. Every assignment or
' arithmetic step is recorded by an AddHistoryLogEntry call naming the rule number and action.
' Assembly-name custom conditions are computed lazily and cached on the WindowInfo object through
' paired CFNotSet_/CF_ fields.
Imports CMCDataManager
Imports ObjectLocator

Imports ClassDWTVendorMaterialPrice
Imports ClassVendors
Imports ClassDWTParams

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Returns the current answer display name of one of two questions, chosen by whether
	''' ShortDescriptionIDList holds 21: with 21 present it reads Sidelite Panel / Sidelite Glass
	''' Size, otherwise Door Panel / Glass Size. The two If tests are exact opposites, so exactly
	''' one lookup runs and exactly one history entry is written.
	''' </summary>
	Private Function GetWindowInstructionValue_Case26(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
		Dim InputWindow As WeltaRia.AWindow = SourceWindow
		Dim InputWindowWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim InputWindowGrillApp As WeltaRia.AGrilleApp = Nothing
		InputWindowWrapping = InputWindow.ParentWrapping
		InputWindowGrillApp = InputWindow.Grilleapp
		Dim oCommonWindow As New BOMRule

		oCommonWindow.Window = InputWindow
		oCommonWindow.Wrapping = InputWindowWrapping
		oCommonWindow.GrilleApp = InputWindowGrillApp

		Dim sCommon As String = String.Empty
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (ShortDescriptionIDList.Contains(21)) Then
			sCommon = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Sidelite Glass Size")
			rc = sCommon
			AddHistoryLogEntryVirtualFunctionRule(7368, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Glass Size")
		End If
		If (Not ShortDescriptionIDList.Contains(21)) Then
			sCommon = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Glass Size")
			rc = sCommon
			AddHistoryLogEntryVirtualFunctionRule(47427, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Question Current Answer Display Name (Window)", "Door Panel", "Glass Size")
		End If

		GetWindowInstructionValue_Case26 = rc
	End Function


	''' <summary>
	''' Starts from 0.1875 and, only for series IDs 1 and 18, lets rule R68772 replace it with 0
	''' when the glazing method matches; for any other series the result is 0.1875 unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case769(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
		Dim InputWindow As WeltaRia.AWindow = SourceWindow
		Dim InputWindowWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim InputWindowGrillApp As WeltaRia.AGrilleApp = Nothing
		InputWindowWrapping = InputWindow.ParentWrapping
		InputWindowGrillApp = InputWindow.Grilleapp
		Dim oCommonWindow As New BOMRule

		oCommonWindow.Window = InputWindow
		oCommonWindow.Wrapping = InputWindowWrapping
		oCommonWindow.GrilleApp = InputWindowGrillApp

		Dim sCommon As String = String.Empty
		' One WindowInfo instance is shared by every helper of this call; it supplies the question
		' answers and also holds the cached custom-condition results.
		Dim WindowInfo As New WindowInfo_WNAIV769(InputWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (True) Then
			'BAS - 2859(This change is required to make 0.1875 to default value irrespective of Equation)
			sCommon = "0.1875"
			rc = sCommon
			AddHistoryLogEntryStandardValueRule(67291, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.1875")

		End If
		If (WindowInfo.iSeriesID = 1 OrElse WindowInfo.iSeriesID = 18) Then
			rc = GetWindowInstructionValue_Case769_R68772(AssemblyID, InstructionID, rc, oCommonWindow, WindowInfo, oAttributes)
		End If

		GetWindowInstructionValue_Case769 = rc
	End Function


	''' <summary>
	''' Sets rc to "0" when any of four glazing cases holds: Interior Set Only, Single with an
	''' interior row in the assembly name; Single Exterior &amp; Interior with no further test;
	''' Exterior Set Only, Single with an exterior row; or Thermo Exterior Single Interior with an
	''' interior row. For example, Exterior Set Only, Single without an exterior row leaves the
	''' incoming 0.1875.
	''' </summary>
	Private Function GetWindowInstructionValue_Case769_R68772(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV769, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sWorking As String = String.Empty
		' The rule is stamped with its rule number and case number 769 before it is handed to each
		' CSRuleVariableValue call below.
		oRule.SetMainProperties(68771, 0, 769, 0, 0, 0)

		Dim bApplies As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single"
		If bApplies Then
			' Lazy cache: CustomCondition is called only while the CFNotSet_ flag is True, and the
			' flag is then cleared, so later tests in this helper reuse the stored result instead
			' of evaluating the condition again.
			If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
				winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
		End If
		' Each later test runs only when all earlier ones failed, so the chain behaves as an OR
		' and stops at the first match.
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior"
		End If
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
					winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
			End If
		End If
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If
		' Without a match, rc is returned exactly as passed in and no history entry is written for
		' this rule.
		If bApplies Then
			sWorking = "0"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(68771, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0")
		End If

		GetWindowInstructionValue_Case769_R68772 = rc
	End Function


	''' <summary>
	''' Starts from 0.5; only when the base product type contains Sliding do the further rules run,
	''' otherwise 0.5 is returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case768(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
		Dim InputWindow As WeltaRia.AWindow = SourceWindow
		Dim InputWindowWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim InputWindowGrillApp As WeltaRia.AGrilleApp = Nothing
		InputWindowWrapping = InputWindow.ParentWrapping
		InputWindowGrillApp = InputWindow.Grilleapp
		Dim oCommonWindow As New BOMRule

		oCommonWindow.Window = InputWindow
		oCommonWindow.Wrapping = InputWindowWrapping
		oCommonWindow.GrilleApp = InputWindowGrillApp

		Dim sCommon As String = String.Empty
		Dim WindowInfo As New WindowInfo_WNAIV768(InputWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (True) Then
			'BAS - 2859(This change is required to make 0.5 to default value irrespective of Equation)
			sCommon = "0.5"
			rc = sCommon
			AddHistoryLogEntryStandardValueRule(67293, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.5")
		End If

		' A null or empty sBasePType counts as not sliding, and the comparison ignores case, so a
		' value such as "SLIDING Patio" matches.
		If (String.IsNullOrEmpty(WindowInfo.sBasePType) = False AndAlso WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case768_R70648(AssemblyID, InstructionID, rc, oCommonWindow, WindowInfo, oAttributes)
		End If

		GetWindowInstructionValue_Case768 = rc
	End Function


	''' <summary>
	''' Runs three rule groups in a fixed order, each able to overwrite rc, so the last matching
	''' group decides. Example: series 6, Triple - Sealed Unit and no Yes on the internal-options
	''' question gives 0.4375; the same window with Yes and DMA vintage Pre 2005 ends at 0.5625.
	''' </summary>
	Private Function GetWindowInstructionValue_Case768_R70648(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV768, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' This series list shares no ID with the 1/18 test further down, so R67295 and R68776
		' never both run for one window.
		If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
			rc = GetWindowInstructionValue_Case768_R67295(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		' The rule is stamped before the internal-options question is read through it, so that
		' lookup sees rule 69287 rather than an earlier helper's settings.
		oRule.SetMainProperties(69287, 0, 0, 0, 0, 0)

		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Glass, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes") Then
			rc = GetWindowInstructionValue_Case768_R69287(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		If (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18) Then
			rc = GetWindowInstructionValue_Case768_R68776(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		GetWindowInstructionValue_Case768_R70648 = rc
	End Function

	''' <summary>
	''' The two tests are exact opposites, so every call sets rc to either 0.75 or 0.4375, replacing
	''' the 0.5 default; the rule is restamped between them so each lookup and history entry carries
	''' its own rule number.
	''' </summary>
	Private Function GetWindowInstructionValue_Case768_R67295(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV768, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sWorking As String = String.Empty

		oRule.SetMainProperties(67294, 0, 768, 0, 0, 0)

		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) <> "Triple - Sealed Unit") Then
			sWorking = "0.75"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(67294, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.75")
		End If

		oRule.SetMainProperties(67296, 0, 768, 0, 0, 0)

		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
			sWorking = "0.4375"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(67296, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.4375")
		End If

		GetWindowInstructionValue_Case768_R67295 = rc
	End Function

	''' <summary>
	''' Series 1 with DMA vintage Pre 2016 gives 0.375; any other series with Pre 2005 gives 0.5625.
	''' The series tests exclude each other, so at most one value is set, and otherwise rc passes
	''' through unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case768_R69287(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV768, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sWorking As String = String.Empty

		oRule.SetMainProperties(73897, 0, 768, 0, 0, 0)

		If (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Question, winProps.QV5_Glass_DMAGlassVintageAnswer, RuleSections.Glass, "Glass", "DMA Glass Vintage")) = "Pre 2016") Then
			sWorking = "0.375"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(73897, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.375")
		End If

		oRule.SetMainProperties(69286, 0, 768, 0, 0, 0)

		If (winProps.iSeriesID <> 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Question, winProps.QV5_Glass_DMAGlassVintageAnswer, RuleSections.Glass, "Glass", "DMA Glass Vintage")) = "Pre 2005") Then
			sWorking = "0.5625"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(69286, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.5625")
		End If

		GetWindowInstructionValue_Case768_R69287 = rc
	End Function

	''' <summary>
	''' Same glazing-method chain and cached assembly-name conditions as R68772, logged under rule
	''' 68775. Because it runs last in R70648, a match here turns an earlier 0.375 from R69287 into
	''' 0.
	''' </summary>
	Private Function GetWindowInstructionValue_Case768_R68776(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV768, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sWorking As String = String.Empty

		oRule.SetMainProperties(68775, 0, 768, 0, 0, 0)

		Dim bApplies As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single"
		If bApplies Then
			If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
				winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
		End If
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior"
		End If
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
					winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
			End If
		End If
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If
		If bApplies Then
			sWorking = "0"
			rc = sWorking
			AddHistoryLogEntryStandardValueRule(68775, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0")
		End If

		GetWindowInstructionValue_Case768_R68776 = rc
	End Function


	''' <summary>
	''' Builds (width + height − 4 × spacer depth) × 2, doubled again for Triple - Sealed Unit, then
	''' divided by 12. Example: depth 0.5, width 30, height 40 gives −2, then 68, then 136, then
	''' about 11.33; with triple glazing 272 / 12 is about 22.67. Width and height come from the
	''' slider instructions for sliding types and from the plain glass instructions otherwise.
	''' </summary>
	Private Function GetWindowInstructionValue_Case770(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
		Dim InputWindow As WeltaRia.AWindow = SourceWindow
		Dim InputWindowWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim InputWindowGrillApp As WeltaRia.AGrilleApp = Nothing
		InputWindowWrapping = InputWindow.ParentWrapping
		InputWindowGrillApp = InputWindow.Grilleapp
		Dim oCommonWindow As New BOMRule

		oCommonWindow.Window = InputWindow
		oCommonWindow.Wrapping = InputWindowWrapping
		oCommonWindow.GrilleApp = InputWindowGrillApp

		Dim sCommon As String = String.Empty

		' All arithmetic in this case is done in Single precision, so results carry Single
		' rounding before SingleToString turns them back into text.
		Dim dblValue As Single = 0
		Dim dblSetValue As Single = 0
		Dim WindowInfo As New WindowInfo_WNAIV770(InputWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (True) Then
			' rc first takes the Glass Spacer Depth instruction value, and the same block then
			' multiplies it by −4 under rule 67302.
			sCommon = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Spacer Depth")
			rc = sCommon
			AddHistoryLogEntryVirtualFunctionRule(67299, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Spacer Depth")
			sCommon = "-4"
			' Arithmetic pattern used by every step: when FormatAsSingle accepts both rc and the
			' operand, the operation is applied and the result stored as text; when only the
			' operand is rejected, rc becomes the operand text; when rc itself is rejected, a
			' non-empty rc passes through unchanged.
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue *= dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				' An empty rc is replaced by the m_sError format filled with the rule number and
				' the verb, so the failing step is named in the output.
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "67302", "multiply by")
			End If
			' The history entry is written whether or not the multiplication actually took place,
			' recording whatever rc now holds.
			AddHistoryLogEntryStandardValueRule(67302, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.CurrentAssembly, "-4")
		End If

		If (String.IsNullOrEmpty(WindowInfo.sBasePType) = False AndAlso WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case770_R70315(AssemblyID, InstructionID, rc, oCommonWindow, WindowInfo, oAttributes)
		End If

		' This test is the exact negation of the sliding test above, so exactly one of the two add
		' rules runs, and a null or empty base type takes the plain Glass Width/Height path.
		If (String.IsNullOrEmpty(WindowInfo.sBasePType) = False AndAlso WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
			rc = GetWindowInstructionValue_Case770_R70316(AssemblyID, InstructionID, rc, oCommonWindow, WindowInfo, oAttributes)
		End If

		' Unconditional doubling under rule 67303, applied after width and height have been added.
		If (True) Then
			sCommon = "2"
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue *= dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "67303", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(67303, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.CurrentAssembly, "2")
		End If

		oCommonWindow.SetMainProperties(67304, 0, 770, 0, 0, 0)

		' Triple - Sealed Unit doubles the value a second time, so triple glazing gives four times
		' the sum before the final division.
		If (CSRuleVariableValue(oCommonWindow, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
			sCommon = "2"
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue *= dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "67304", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(67304, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.CurrentAssembly, "2")
		End If

		' The divisor is the constant 12, so this step cannot divide by zero; a rejected rc is
		' handled as in the earlier steps.
		If (True) Then
			sCommon = "12"
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue /= dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "70350", "divide by")
			End If
			AddHistoryLogEntryStandardValueRule(70350, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.CurrentAssembly, "12")
		End If
		GetWindowInstructionValue_Case770 = rc
	End Function


	''' <summary>
	''' Adds the Slider Glass Width and then the Slider Glass Height instruction values to rc, each
	''' as an independent step with its own rule number and history entry. If a lookup returns text
	''' that FormatAsSingle rejects, rc becomes that text and the next step leaves it unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case770_R70315(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV770, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sCommon As String = String.Empty
		Dim dblValue As Single = 0
		Dim dblSetValue As Single = 0
		If (True) Then
			sCommon = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue += dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "67297", "add to")
			End If
			AddHistoryLogEntryVirtualFunctionRule(67297, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Width")
			sCommon = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Height")
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue += dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "67298", "add to")
			End If
			AddHistoryLogEntryVirtualFunctionRule(67298, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Height")
		End If

		GetWindowInstructionValue_Case770_R70315 = rc
	End Function

	''' <summary>
	''' Same two-step addition as R70315, but reading the plain Glass Width and Glass Height
	''' instructions and logging rules 70314 and 70313; it is used for every base type that is not
	''' sliding.
	''' </summary>
	Private Function GetWindowInstructionValue_Case770_R70316(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV770, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sCommon As String = String.Empty
		Dim dblValue As Single = 0
		Dim dblSetValue As Single = 0
		If (True) Then
			sCommon = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue += dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "70314", "add to")
			End If
			AddHistoryLogEntryVirtualFunctionRule(70314, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
			sCommon = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
			If FormatAsSingle(rc, dblValue) _
			Then
				If FormatAsSingle(sCommon, dblSetValue) _
				Then
					dblValue += dblSetValue
					rc = SingleToString(dblValue)
				Else
					rc = sCommon
				End If
			Else
				If 0 = rc.Length Then rc = System.String.Format(m_sError, "70313", "add to")
			End If
			AddHistoryLogEntryVirtualFunctionRule(70313, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
		End If

		GetWindowInstructionValue_Case770_R70316 = rc
	End Function

End Class
