' Builds instruction strings for a window's bill-of-materials entries, with one private function
' per case number. Each case function binds a new BOMRule to the window, its parent wrapping and
' its grille app. Most cases also wrap the window or grille app in a case-specific info object
' that supplies the answers. Rules then run in a fixed order: SetMainProperties points the shared
' rule at a rule id, CSRuleVariableValue reads an answer, and on a match rc is replaced or
' appended to, with each change written to the history log. Because later Replace steps overwrite
' earlier ones, the order of blocks decides the final value, and _R helpers receive rc and the
' same rule object and hand back the new string.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
       Inherits NonCS_BillOfMaterials

#Region "Window Info Classes"
#End Region

#Region "Grilleapp Info Classes"
#End Region

#Region "GetWindowInstructionValue Routine"
       ''' <summary>
       ''' Case 925 picks a paint code from the paint answer. The four sections compare that answer
       ''' with four distinct literals, so when the answer reads the same on each call at most one
       ''' _R helper runs. If nothing matches, for example an answer of "No", rc stays empty.
       ''' </summary>
       Private Function GetWindowInstructionValue_Case925(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
           Dim rc As String = String.Empty
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           ' SourceWindow is dereferenced here, so it must not be Nothing; the wrapping and grille
           ' app are taken straight from it.
           oWrapping = oWindow.ParentWrapping
           oGrilleApp = oWindow.Grilleapp
           ' This one rule object carries the window context into every CSRuleVariableValue call
           ' in this case and is also passed to the helpers, which re-point it with their own
           ' SetMainProperties calls.
           Dim oRule As BOMRule = New BOMRule
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           Dim oAttributes As BOMLookupRoutineAttributes
           Dim bSuccess As Boolean
           ' The answers handed to each RuleVariable come from this wrapper, so any test that
           ' needs a new answer needs a matching property on WindowInfo_WNAIV925.
           Dim winProps As New WindowInfo_WNAIV925(oWindow)
           ' FROM Section: 825 - Exterior
           oRule.SetMainProperties(72064, 0, 0, 0, 0, 0)
           bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.eSection, "Color / Finish", "Paint")) = "Exterior")

           If (bSuccess) Then
               ' rc is passed ByVal and is still empty at this point; the helper's return value
               ' must be assigned back, or the chosen code is lost.
               rc = GetWindowInstructionValue_Case925_R72064(AssemblyID, InstructionID, rc, oRule, winProps)
           End If
           ' FROM Section: 827 - Interior
           oRule.SetMainProperties(72065, 0, 0, 0, 0, 0)
           ' The same answer is read again, now under rule 72065, because every section
           ' re-evaluates it under its own rule id.
           bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.eSection, "Color / Finish", "Paint")) = "Interior")

           If (bSuccess) Then
               rc = GetWindowInstructionValue_Case925_R72065(AssemblyID, InstructionID, rc, oRule, winProps)
           End If
           ' FROM Section: 829 - Same
           oRule.SetMainProperties(72068, 0, 0, 0, 0, 0)
           bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.eSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")

           If (bSuccess) Then
               rc = GetWindowInstructionValue_Case925_R72068(AssemblyID, InstructionID, rc, oRule, winProps)
           End If
           ' FROM Section: 831 - Different
           oRule.SetMainProperties(72073, 0, 0, 0, 0, 0)
           bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.eSection, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

           If (bSuccess) Then
               rc = GetWindowInstructionValue_Case925_R72073(AssemblyID, InstructionID, rc, oRule, winProps)
           End If
           ' Returns the string built by whichever helper ran, or an empty string when no paint
           ' section matched.
           Return rc
       End Function
       ''' <summary>
       ''' Exterior-only paint: looks up the exterior colour answer in attribute table "166" and
       ''' appends " Ext". A lookup that returns "X" gives "X Ext". bSuccess is fixed at true, so
       ''' the body always runs once this helper is called.
       ''' </summary>
       Private Function GetWindowInstructionValue_Case925_R72064(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV925) As String
           Dim result As String = String.Empty
           Dim sResult As String = ""
           ' FROM Section: x - No section
           oRule.SetMainProperties(72060, 0, 925, 0, 0, 0)
           Dim bSuccess As Boolean = true

           If (bSuccess) Then
               ' The second number given to SetLookupProperties matches the table key "166" passed
               ' to LookupAttribute below, tying the logged lookup to the table actually read.
               oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
               sResult = CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color"))
               result = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "166")
               ' The lookup replaces the incoming rc outright, which is why the history entry
               ' records Replace; anything the caller passed in is discarded.
               rc = result
               AddHistoryLogEntryLookupTableRule(72060, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Paint Exterior Color")

               ' FROM Section: 833 - Paint Formula
               result = " Ext"
               ' The suffix is appended after the lookup, and the Concat history entry records the
               ' whole string after appending.
               rc = rc & result
               AddHistoryLogEntryStandardValueRule(72062, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " Ext")

           End If
           Return rc
       End Function
       ''' <summary>
       ''' Interior-only paint: same pattern as the exterior helper but reads the interior colour
       ''' answer from table "89" and appends " Int", so a lookup of "Y" gives "Y Int".
       ''' </summary>
       Private Function GetWindowInstructionValue_Case925_R72065(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV925) As String
           Dim result As String = String.Empty
           Dim sResult As String = ""
           ' FROM Section: x - No section
           oRule.SetMainProperties(72061, 0, 925, 0, 0, 0)
           Dim bSuccess As Boolean = true

           If (bSuccess) Then
               oRule.SetLookupProperties(69, 89, "Paint Interior Color")
               sResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color"))
               result = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "89")
               rc = result
               AddHistoryLogEntryLookupTableRule(72061, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Paint Interior Color")

               ' FROM Section: 836 - Paint Formula
               result = " Int"
               rc = rc & result
               AddHistoryLogEntryStandardValueRule(72063, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " Int")

           End If
           Return rc
       End Function
       ''' <summary>
       ''' Same colour on both sides: a single lookup of the paint colour answer in table "88"
       ''' followed by " Ext&amp;Int", so "Z" becomes "Z Ext&amp;Int".
       ''' </summary>
       Private Function GetWindowInstructionValue_Case925_R72068(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV925) As String
           Dim result As String = String.Empty
           Dim sResult As String = ""
           ' FROM Section: x - No section
           oRule.SetMainProperties(72066, 0, 925, 0, 0, 0)
           Dim bSuccess As Boolean = true

           If (bSuccess) Then
               oRule.SetLookupProperties(68, 88, "Paint Color")
               sResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color"))
               result = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "88")
               rc = result
               AddHistoryLogEntryLookupTableRule(72066, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Paint Color")

               ' FROM Section: 838 - Paint Formula
               result = " Ext&Int"
               rc = rc & result
               AddHistoryLogEntryStandardValueRule(72067, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " Ext&Int")

           End If
           Return rc
       End Function
       ''' <summary>
       ''' Different colours: joins two lookups into one string, exterior then interior. Exterior
       ''' "A" and interior "B" give "A Ext/B Int".
       ''' </summary>
       Private Function GetWindowInstructionValue_Case925_R72073(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV925) As String
           Dim result As String = String.Empty
           Dim sResult As String = ""
           ' FROM Section: x - No section
           oRule.SetMainProperties(72069, 0, 925, 0, 0, 0)
           Dim bSuccess As Boolean = true

           If (bSuccess) Then
               oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
               sResult = CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV3_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color"))
               result = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "166")
               ' Only this first lookup replaces rc; every later step in this helper appends.
               rc = result
               AddHistoryLogEntryLookupTableRule(72069, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Paint Exterior Color")

               ' FROM Section: 840 - Paint Formula
               result = " Ext/"
               rc = rc & result
               AddHistoryLogEntryStandardValueRule(72070, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " Ext/")


               ' The rule is re-pointed to 72071 before the second lookup, so the interior answer
               ' and its history entry belong to that rule and not to 72069.
               oRule.SetMainProperties(72071, 0, 925, 0, 0, 0)

               oRule.SetLookupProperties(69, 89, "Paint Interior Color")
               sResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color"))
               result = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "89")
               ' Unlike the single-colour helpers, this lookup is appended rather than assigned,
               ' which keeps the "A Ext/" prefix; the history entry therefore records Concat.
               rc = rc & result
               AddHistoryLogEntryLookupTableRule(72071, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "Paint Interior Color")

               ' FROM Section: x - No section
               result = " Int"
               rc = rc & result
               AddHistoryLogEntryStandardValueRule(72072, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " Int")

           End If
           Return rc
       End Function
	''' <summary>
	''' Case 966 starts from "PI" unconditionally and then appends a handle-height suffix only when
	''' the unit type is not "Complete Unit". Handle "H3" on a non-complete unit gives "PI H3",
	''' while a complete unit stays "PI". Any handle answer other than H1 or H3 also leaves "PI".
	''' </summary>
	Private Function GetWindowInstructionValue_Case966(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim oAttributes As BOMLookupRoutineAttributes
		Dim bSuccess As Boolean
		Dim winProps As New WindowInfo_WNAIV966(oWindow)
		' FROM Section: Word Document - No section
		bSuccess = true

		If (bSuccess) Then
			Dim result As String = "PI"
			rc = result
			AddHistoryLogEntryStandardValueRule(73434, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "PI")
		End If
		' FROM Section: 209 - Screen
		oRule.SetMainProperties(76103, 0, 966, 0, 0, 0)
		' AndAlso short-circuits, so the unit-type answer is read only when the handle height is
		' "H1".
		bSuccess = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.Answer, winProps.QV2_Screen_ScreenHandleHeightAnswer, RuleSections.eSection, "Screen", "Screen Handle Height")) = "H1") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_UnitTypeAnswer, RuleSections.eSection, "Unit Type", "Unit Type")) <> "Complete Unit"))

		If (bSuccess) Then
			Dim result As String = " H1"
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(76103, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " H1")
		End If
		' FROM Section: 209 - Screen
		oRule.SetMainProperties(76104, 0, 966, 0, 0, 0)
		' The operands are in the opposite order here: the unit type is checked first, so the
		' handle height is read only for units that are not complete. Not (x = y) behaves like x
		' <> y for these strings.
		bSuccess = (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_UnitTypeAnswer, RuleSections.eSection, "Unit Type", "Unit Type")) = "Complete Unit") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.Answer, winProps.QV2_Screen_ScreenHandleHeightAnswer, RuleSections.eSection, "Screen", "Screen Handle Height")) = "H3"))

		If (bSuccess) Then
			Dim result As String = " H3"
			' Appending keeps the leading "PI"; assigning instead would drop it.
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(76104, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, " H3")
		End If
		Return rc
	End Function
	''' <summary>
	''' Case 955 chooses a grille code from the spacer-bar answer and the iGAI value. The four
	''' blocks form a grid: not "Yes" with 6 gives SDL-1, "Yes" with 6 gives SDLG1, not "Yes" with 7
	''' gives SDL-2, and "Yes" with 7 gives SDLG2. Any other iGAI leaves rc empty.
	''' </summary>
	Private Function GetWindowInstructionValue_Case955(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim oAttributes As BOMLookupRoutineAttributes
		Dim bSuccess As Boolean
		' The info object wraps the grille app taken from the window, not the window itself, so
		' the answers and iGAI come from the grille app.
		Dim winProps As New GrilleAppInfo_WNAIV955(oGrilleApp)
		' FROM Section: Grille Lites - No section
		oRule.SetMainProperties(72742, 0, 955, 0, 0, 0)
		' The section title passed to RuleVariable is String.Empty here, unlike the window-based
		' cases, which give a section name.
		bSuccess = ((CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.eSection, String.Empty, "Spacer Bar Included")) <> "Yes") AndAlso (winProps.iGAI = 6))

		If (bSuccess) Then
			Dim result As String = "SDL-1"
			' Each block replaces rc, so a later matching block would overwrite an earlier code;
			' the grid conditions keep the four matches apart.
			rc = result
			AddHistoryLogEntryStandardValueRule(72742, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "SDL-1")
		End If
		' FROM Section: Grille Lites - No section
		oRule.SetMainProperties(72744, 0, 955, 0, 0, 0)
		bSuccess = ((CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.eSection, String.Empty, "Spacer Bar Included")) = "Yes") AndAlso (winProps.iGAI = 6))

		If (bSuccess) Then
			Dim result As String = "SDLG1"
			rc = result
			AddHistoryLogEntryStandardValueRule(72744, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "SDLG1")
		End If
		' FROM Section: Grille Lites - No section
		oRule.SetMainProperties(72743, 0, 955, 0, 0, 0)
		bSuccess = ((CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.eSection, String.Empty, "Spacer Bar Included")) <> "Yes") AndAlso (winProps.iGAI = 7))

		If (bSuccess) Then
			Dim result As String = "SDL-2"
			rc = result
			AddHistoryLogEntryStandardValueRule(72743, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "SDL-2")
		End If
		' FROM Section: Grille Lites - No section
		oRule.SetMainProperties(72745, 0, 955, 0, 0, 0)
		bSuccess = ((CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.eSection, String.Empty, "Spacer Bar Included")) = "Yes") AndAlso (winProps.iGAI = 7))

		If (bSuccess) Then
			Dim result As String = "SDLG2"
			rc = result
			AddHistoryLogEntryStandardValueRule(72745, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "SDLG2")
		End If
		Return rc
	End Function

	''' <summary>
	''' Case 791 appends a security-bar code chosen by the security-bar answer. The five tests
	''' compare one answer with five distinct literals, so starting from empty the result is a
	''' single code. For example, "Adjustable Security Bar Black" gives "SBI-A1-BK", and any
	''' unlisted answer gives an empty string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case791(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim oAttributes As BOMLookupRoutineAttributes
		Dim bSuccess As Boolean
		Dim winProps As New WindowInfo_WNAIV791(oWindow)
		' FROM Section: Window - No section
		oRule.SetMainProperties(67929, 0, 791, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.eSection, "Hardware", "Security Bar")) = "Security Bar")

		If (bSuccess) Then
			Dim result As String = "SBI"
			' Concat rather than Replace is used, but since rc starts empty and only one block can
			' match, the effect is the same as assigning.
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(67929, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "SBI")
		End If
		' FROM Section: Window - No section
		oRule.SetMainProperties(90625, 0, 791, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.eSection, "Hardware", "Security Bar")) = "Adjustable Security Bar White")

		If (bSuccess) Then
			Dim result As String = "SBI-A1-WV"
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(90625, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "SBI-A1-WV")
		End If
		' FROM Section: Window - No section
		oRule.SetMainProperties(90626, 0, 791, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.eSection, "Hardware", "Security Bar")) = "Adjustable Security Bar Black")

		If (bSuccess) Then
			Dim result As String = "SBI-A1-BK"
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(90626, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "SBI-A1-BK")
		End If
		' FROM Section: Window - No section
		oRule.SetMainProperties(73094, 0, 791, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.eSection, "Hardware", "Security Bar")) = "Prep for Security Bar")

		If (bSuccess) Then
			Dim result As String = "SBP"
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(73094, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "SBP")
		End If
		' FROM Section: Window - No section
		oRule.SetMainProperties(90627, 0, 791, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.eSection, "Hardware", "Security Bar")) = "Prep for Adjusted Security Bar")

		If (bSuccess) Then
			Dim result As String = "SBP-A1"
			rc = rc & result
			AddHistoryLogEntryStandardValueRule(90627, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concat, BomHistoryTargets.Instruction, "SBP-A1")
		End If
		Return rc
	End Function
	''' <summary>
	''' Case 942 always returns "SP". There is no condition and no answer lookup, and the value is
	''' logged as a Replace under rule 72635.
	''' </summary>
	Private Function GetWindowInstructionValue_Case942(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim bSuccess As Boolean
		' FROM Section: Word Document - No section
		bSuccess = true

		If (bSuccess) Then
			Dim result As String = "SP"
			rc = result
			AddHistoryLogEntryStandardValueRule(72635, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "SP")
		End If
		Return rc
	End Function
	''' <summary>
	''' Case 967 sets a toplite code in layers. It starts from a default "TLI", then the
	''' installation answer may replace it with "TLK" for "Knocked Down" or "TLI" for "Installed".
	''' Finally, when the IsToplitePresent condition holds, the helper replaces everything with a
	''' custom value. For example, "Knocked Down" with a toplite present ends with the custom code,
	''' not "TLK".
	''' </summary>
	Private Function GetWindowInstructionValue_Case967(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		Dim oAttributes As BOMLookupRoutineAttributes
		Dim bSuccess As Boolean
		Dim winProps As New WindowInfo_WNAIV967(oWindow)
		' oAttributes is built from the source window and assembly id, and it feeds both the
		' custom condition and the custom value routine in the helper.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' FROM Section: Word Document - No section
		bSuccess = true

		If (bSuccess) Then
			Dim result As String = "TLI"
			' This unconditional default is what is returned when the installation answer is
			' neither listed value and no toplite is present.
			rc = result
			AddHistoryLogEntryStandardValueRule(74273, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "TLI")
		End If
		' FROM Section: Unit Type - No section
		oRule.SetMainProperties(73440, 0, 967, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_TopliteInstallationAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_TopliteInstallationAnswer, RuleSections.eSection, "Unit Type", "Toplite Installation")) = "Knocked Down")

		If (bSuccess) Then
			Dim result As String = "TLK"
			rc = result
			AddHistoryLogEntryStandardValueRule(73440, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "TLK")
		End If
		' FROM Section: Unit Type - No section
		oRule.SetMainProperties(73439, 0, 967, 0, 0, 0)
		bSuccess = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_TopliteInstallationAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_TopliteInstallationAnswer, RuleSections.eSection, "Unit Type", "Toplite Installation")) = "Installed")

		If (bSuccess) Then
			Dim result As String = "TLI"
			rc = result
			AddHistoryLogEntryStandardValueRule(73439, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "TLI")
		End If
		' FROM Section: Unit Type - No section
		If winProps.CFNotSet_IsToplitePresent Then
			winProps.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_IsToplitePresent = False
		End If
		' No SetMainProperties call comes before this test, so the rule still holds id 73439 from
		' the previous block.
		bSuccess = winProps.CF_IsToplitePresent

		If (bSuccess) Then
			' The helper receives the current rc but overwrites it, so the earlier TLI or TLK
			' choice survives only in the history log.
			rc = GetWindowInstructionValue_Case967_R74275(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Writes and logs "TLI", then replaces it with the value returned by the
	''' GetTopliteSliderAttachmentCode routine. The returned string is always that custom value,
	''' even if it is empty.
	''' </summary>
	Private Function GetWindowInstructionValue_Case967_R74275(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		 ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV967, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim result As String = String.Empty
		' FROM Section: x - No section
		Dim bSuccess As Boolean = true

		If (bSuccess) Then
			result = "TLI"
			rc = result
			AddHistoryLogEntryStandardValueRule(74274, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "TLI")
			' CustomBOMValue runs the named routine with the attributes built in the calling case,
			' and its result replaces rc, which is logged as a custom-function rule under 74276.
			result = CustomBOMValue("GetTopliteSliderAttachmentCode", New CustomBOMValueParam(oAttributes))
			rc = result
			AddHistoryLogEntryCustomFunctionRule(74276, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "GetTopliteSliderAttachmentCode")
		End If
		Return rc
	End Function
#End Region

End Class
