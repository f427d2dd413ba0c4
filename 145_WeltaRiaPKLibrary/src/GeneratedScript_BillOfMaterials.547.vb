' Computes bill-of-materials quantities for individual window parts, one function per case number,
' each returning the quantity as a string. Each case builds a BOMRule around the source window,
' its parent wrapping and its grille app, then applies rules in a fixed order. A matching rule
' either replaces the running value (CHANGE_TO) or multiplies it (MULTIPLY_BY), so a later match
' overrides an earlier one. Conditions read product type, series and question answers from a
' WindowInfo wrapper, and question answers go through CSRuleVariableValue only after
' SetMainProperties has stamped the rule number and case onto oRule. Some cases pass the running
' value into a series-specific sub-function, which takes rc by value and returns the new quantity,
' and every applied rule writes a history entry.
Imports ZALDETIA.Debug
Imports ZALDETIA.DebugString
Imports WeltaRia
Imports WeltaRia.CSC
Imports WeltaRia.ProductFamilies
Imports WeltaRia.ProductIDs
Imports WeltaRia.ProductTypes
Imports WeltaRia.SashTypes

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials


	''' <summary>
	''' Case 299 starts every window at 1, and two later rules can raise it to 2: one for
	''' specialties units, one for doors whose operating panel is a center panel operating left or
	''' right. Both write the same 2, so their order only changes which history entries appear.
	''' </summary>
	Private Function GetWindowPartValue_Case299(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		' oRule carries the window, wrapping and grille app; question lookups receive it, together
		' with the rule number and case set on it just before.
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		' rc is the running quantity; each applied rule overwrites it, and whatever it holds after
		' the last rule is what the caller receives.
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		' Reading ParentWrapping dereferences the window, so a Nothing SourceWindow raises a
		' NullReferenceException here before any rule runs.
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean
		' p exposes the base product type and the operating-panel question answer that the rules
		' below test.
		Dim p As New WindowInfo_WNPV299(oWindow)

		' ok is forced True, so this default rule fires for every window and sets 1 before any
		' conditional rule is tried.
		ok = True
		If ok Then
			result = "1"
			rc = result
			' The arguments are the rule number, the value now in rc, the assembly, the part, the
			' action, the target and the literal the rule applied; every call in this file passes
			' -1 in the same two slots.
			AddHistoryLogEntryStandardValueRule(69262, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		' This replaces the default rather than adding to it, so a specialties unit reports 2, not
		' 3.
		ok = (p.iBasePType = ProductTypes.Specialties)
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(71713, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		' Sets rule 80229 and case 299 on oRule ahead of the two question lookups on the next
		' line, which are given oRule.
		oRule.SetMainProperties(80229, , , 299, , )

		' AndAlso short-circuits, so a non-door never reads the question. The right arm repeats
		' the door test and the lookup, and it runs only when the left arm is False. Example: a
		' door answering "Center Panel Operating Right" runs both lookups and ends at 2, while a
		' window with the same answer stays at 1.
		ok = ((p.iBasePType = ProductTypes.Door AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")) OrElse (p.iBasePType = ProductTypes.Door AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")))
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(80229, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		' The default rule always fires, so this returns "1" or "2" and never an empty string.
		Return rc

	End Function


	''' <summary>
	''' Case 315 tests no condition: every window gets 4, recorded under rule 68667.
	''' </summary>
	Private Function GetWindowPartValue_Case315(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "4"
			rc = result
			AddHistoryLogEntryStandardValueRule(68667, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		' The result is always "4".
		Return rc

	End Function


	''' <summary>
	''' Case 316 always returns 2 and records it under rule 68668.
	''' </summary>
	Private Function GetWindowPartValue_Case316(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(68668, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 312 also always returns 2; only its rule number, 68669, tells it apart from case 316 in
	''' the history.
	''' </summary>
	Private Function GetWindowPartValue_Case312(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(68669, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 301 defaults to 1 and becomes 2 when the operating panel is a center panel operating
	''' left or right, or when the base type is specialties. Unlike case 299, there is no door
	''' requirement.
	''' </summary>
	Private Function GetWindowPartValue_Case301(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean
		Dim p As New WindowInfo_WNPV301(oWindow)

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(61388, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		' Sets rule 69382 and case 301 before the question is read, so the lookups below run under
		' that context.
		oRule.SetMainProperties(69382, , , 301, , )

		' The If Not ok chain is a short-circuit OR: each later test runs only while nothing has
		' matched yet. A "Center Panel Operating Left" answer therefore skips the second lookup
		' and the specialties check.
		ok = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
		If Not ok Then
			ok = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
		End If
		If Not ok Then
			ok = (p.iBasePType = ProductTypes.Specialties)
		End If
		' Example: a window answering "Center Panel Operating Right" fails the first test, passes
		' the second, and ends at 2, logged as rule 69382.
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(69382, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 300 first sets 1, or 2 for three panel answers or a specialties unit, and then lets
	''' series 1 or series 18 refine that value through a sub-rule.
	''' </summary>
	Private Function GetWindowPartValue_Case300(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean
		' p supplies the panel answer, the base type, the series and, for series 18, the product
		' type and the complete-door answer.
		Dim p As New WindowInfo_WNPV300(oWindow)

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(61393, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		' Sets rule 69384 and case 300 on oRule before the panel answer is read.
		oRule.SetMainProperties(69384, , , 300, , )

		' Three accepted answers are tried in turn, followed by the specialties check; the first
		' match stops the chain.
		ok = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)")
		If Not ok Then
			ok = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
		End If
		If Not ok Then
			ok = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QUESTION_VAR, p.QV2_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
		End If
		If Not ok Then
			ok = (p.iBasePType = ProductTypes.Specialties)
		End If
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(69384, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		' The two series tests are separate Ifs, but iSeriesID holds a single value, so at most
		' one of them calls its sub-rule.
		ok = (p.iSeriesID = 1)
		If ok Then
			' rc goes in by value, so the sub-rule's result takes effect only through this
			' assignment.
			rc = GetWindowPartValue_Case300_R67835(AssemblyID, PartID, rc, oRule, p)
		End If

		ok = (p.iSeriesID = 18)
		If ok Then
			' Series 18 gets its own sub-rule, which can both replace and multiply the quantity.
			rc = GetWindowPartValue_Case300_R83823(AssemblyID, PartID, rc, oRule, p)
		End If

		Return rc

	End Function


	''' <summary>
	''' The series-1 sub-rule for case 300 always replaces the incoming value with 2. For series 1
	''' the panel-answer rules therefore make no difference: a plain window goes from 1 to 2.
	''' </summary>
	Private Function GetWindowPartValue_Case300_R67835(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV300) As String

		Dim result As String = String.Empty

		Dim ok As Boolean

		ok = True
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(67834, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		Return rc

	End Function


	''' <summary>
	''' The series-18 sub-rule picks 1, 2 or 4 from iPType, not the iBasePType used by the other
	''' rules, and can then double the result for a complete door.
	''' </summary>
	Private Function GetWindowPartValue_Case300_R83823(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV300) As String

		Dim result As String = String.Empty
		' mult holds the parsed running quantity and para004 the parsed factor during the multiply
		' step.
		Dim mult As Single = 0, para004 As Single = 0
		Dim ok As Boolean

		' If iPType matches none of the three types, rc keeps the value that case 300's base rules
		' produced.
		ok = (winProps.iPType = ProductTypes.Window)
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(83819, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		ok = (winProps.iPType = ProductTypes.Door)
		If ok Then
			result = "2"
			rc = result
			AddHistoryLogEntryStandardValueRule(83820, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		ok = (winProps.iPType = ProductTypes.Specialties)
		If ok Then
			result = "4"
			rc = result
			AddHistoryLogEntryStandardValueRule(83821, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		' Sets rule 83822 and case 300 before the complete-door question is read.
		oRule.SetMainProperties(83822, , , 300, , )

		' A "Complete Door (2 Sets of Panel)" answer multiplies the quantity by 2 instead of
		' replacing it. Example: a door at 2 becomes 2 × 2 = 4, and a specialties unit at 4
		' becomes 8.
		ok = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.QUESTION_VAR, winProps.QV4_Frame_CompleteDoorAnswer, , "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
		If ok Then
			result = "2"
			' If both rc and the factor parse as Single, rc becomes their product written back
			' through SingleToString. If the factor does not parse, rc takes the factor text. If
			' rc does not parse, an empty rc becomes error text and a non-empty rc is left
			' unchanged.
			If FormatAsSingle(rc, mult) Then
				If FormatAsSingle(result, para004) Then
					mult *= para004
					rc = SingleToString(mult)
				Else
					rc = result
				End If
			Else
				If rc.Length = 0 Then
					' The error text built from m_sError, the rule number and "multiply by" is
					' stored in rc itself, so the caller receives that message instead of a
					' number.
					rc = String.Format(m_sError, "83822", "multiply by")
				End If
			End If
			' The history entry records MULTIPLY_BY with the factor "2", while rc holds the
			' product or the error text.
			AddHistoryLogEntryStandardValueRule(83822, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.MULTIPLY_BY, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 294 tests nothing and always returns 1, logged as rule 60728.
	''' </summary>
	Private Function GetWindowPartValue_Case294(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(60728, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 308 picks 4, 6 or 8 for a window, door or specialties base type, and has no
	''' unconditional default. A base type outside these three, on a series other than 1, returns an
	''' empty string.
	''' </summary>
	Private Function GetWindowPartValue_Case308(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean
		Dim p As New WindowInfo_WNPV308(oWindow)

		ok = (p.iBasePType = ProductTypes.Window)
		If ok Then
			result = "4"
			rc = result
			AddHistoryLogEntryStandardValueRule(60699, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		ok = (p.iBasePType = ProductTypes.Door)
		If ok Then
			result = "6"
			rc = result
			AddHistoryLogEntryStandardValueRule(60700, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "6")
		End If

		ok = (p.iBasePType = ProductTypes.Specialties)
		If ok Then
			result = "8"
			rc = result
			AddHistoryLogEntryStandardValueRule(70982, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "8")
		End If

		' Series 1 hands the value to a sub-rule that starts from its own base, so the 4, 6 or 8
		' set above does not carry over.
		ok = (p.iSeriesID = 1)
		If ok Then
			rc = GetWindowPartValue_Case308_R67752(AssemblyID, PartID, rc, oRule, p)
		End If

		Return rc

	End Function


	''' <summary>
	''' The series-1 sub-rule for case 308 resets the quantity to 4 and then multiplies it by 2, 3
	''' or 4 by base type. Example: a window gets 4 × 2 = 8, a door 12 and a specialties unit 16;
	''' any other type stays at 4.
	''' </summary>
	Private Function GetWindowPartValue_Case308_R67752(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV308) As String

		Dim result As String = String.Empty
		Dim mult As Single = 0, para004 As Single = 0
		Dim ok As Boolean

		' This unconditional reset discards whatever quantity case 308 computed before the call.
		ok = True
		If ok Then
			result = "4"
			rc = result
			AddHistoryLogEntryStandardValueRule(67751, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		' Each multiplier test compares the same iBasePType against a different type constant, so
		' a unit gets one multiplier; they do not stack.
		ok = (winProps.iBasePType = ProductTypes.Window)
		If ok Then
			result = "2"
			' rc holds "4" at this point, so the multiply path described for rule 83822 normally
			' forms the product; the error branch matters only if rc cannot be parsed.
			If FormatAsSingle(rc, mult) Then
				If FormatAsSingle(result, para004) Then
					mult *= para004
					rc = SingleToString(mult)
				Else
					rc = result
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "67753", "multiply by")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67753, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.MULTIPLY_BY, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "2")
		End If

		' Doors take a factor of 3 on the base of 4.
		ok = (winProps.iBasePType = ProductTypes.Door)
		If ok Then
			result = "3"
			If FormatAsSingle(rc, mult) Then
				If FormatAsSingle(result, para004) Then
					mult *= para004
					rc = SingleToString(mult)
				Else
					rc = result
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "67754", "multiply by")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67754, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.MULTIPLY_BY, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "3")
		End If

		' Specialties units take a factor of 4, which gives 16.
		ok = (winProps.iBasePType = ProductTypes.Specialties)
		If ok Then
			result = "4"
			If FormatAsSingle(rc, mult) Then
				If FormatAsSingle(result, para004) Then
					mult *= para004
					rc = SingleToString(mult)
				Else
					rc = result
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "67755", "multiply by")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67755, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.MULTIPLY_BY, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		' The returned value replaces rc in case 308.
		Return rc

	End Function


	''' <summary>
	''' Case 287 always returns 1, logged as rule 62337.
	''' </summary>
	Private Function GetWindowPartValue_Case287(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(62337, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 291 always returns 1, logged as rule 60751.
	''' </summary>
	Private Function GetWindowPartValue_Case291(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(60751, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 281 always returns 1, logged as rule 60750.
	''' </summary>
	Private Function GetWindowPartValue_Case281(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(60750, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 303 always returns 1, logged as rule 69270.
	''' </summary>
	Private Function GetWindowPartValue_Case303(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(69270, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 302 always returns 1, logged as rule 61389.
	''' </summary>
	Private Function GetWindowPartValue_Case302(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(61389, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 98 returns a fractional quantity, the literal text "0.05", for every window, logged as
	''' rule 85652.
	''' </summary>
	Private Function GetWindowPartValue_Case98(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			' The value stays as the text "0.05"; nothing here converts it to a number.
			result = "0.05"
			rc = result
			AddHistoryLogEntryStandardValueRule(85652, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "0.05")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 324 always returns 1, logged as rule 67242.
	''' </summary>
	Private Function GetWindowPartValue_Case324(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(67242, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 297 always returns 1, logged as rule 80048.
	''' </summary>
	Private Function GetWindowPartValue_Case297(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(80048, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 23 always returns 1, logged as rule 88176.
	''' </summary>
	Private Function GetWindowPartValue_Case23(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "1"
			rc = result
			AddHistoryLogEntryStandardValueRule(88176, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "1")
		End If

		Return rc

	End Function


	''' <summary>
	''' Case 45 always returns 4, logged as rule 67981, whatever the window's type or series.
	''' </summary>
	Private Function GetWindowPartValue_Case45(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim oWindow As AWindow
		Dim oWrapping As MIREVELWrapping
		Dim oGrilleApp As AGrilleApp
		Dim bOKInvalidLH As Boolean
		Dim newOptSet As AOptionSet
		Dim bFirstPromptLH As Boolean
		Dim rc As String = String.Empty

		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim result As String = String.Empty
		Dim ok As Boolean

		ok = True
		If ok Then
			result = "4"
			rc = result
			AddHistoryLogEntryStandardValueRule(67981, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.CHANGE_TO, NonCS_BillOfMaterials.BomHistoryTargets.QUANTITY, "4")
		End If

		' The result is always "4".
		Return rc

	End Function


End Class
