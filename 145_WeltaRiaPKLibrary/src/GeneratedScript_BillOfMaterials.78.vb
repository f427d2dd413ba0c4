' Evaluates per-window rules that decide whether an assembly instruction stays in a window's bill
' of materials, with one private function per case number. Each case function wraps the source
' window, and in two cases its grille application, in a case-specific property holder. It starts
' from rc = True and tests series IDs, product type and question answers. Whenever a rule matches,
' it sets rc to False and calls AddHistoryLogEntryFilterRule with that rule's number and a Remove
' action on the instruction, so several rules in one case can each log an entry in a single call.
' Custom conditions go through CustomCondition and are cached on the property holder through
' paired CFNotSet_ and CF_ members.
Option Strict Off

Imports WeltaRia.PKLibrary.QuestionVariableHelper
Imports WeltaRia.PKLibrary.Utility.HelperFunctions

#Disable Warning BC42105 ' Function doesn't return a value on all code paths

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
	''' <summary>
	''' Holds two independent rules. Rule 70470 fires for series 1 or 18. Rule 70472 fires when the
	''' base product type is not PK3JambMount and the operating-panel answer matches none of five
	''' listed values. Both can fire in one call, giving two log entries. Example: series 18 with
	''' "Left &amp; Right Operating Panels" fires 70470 only, because cf5 becomes False at that
	''' answer.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case893(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE893(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = (winProps.iSeriesID = 1)
		' cf1 is an OR built by reassignment, so the second comparison only matters when the first
		' one failed.
		If Not (cf1) Then
			cf1 = (winProps.iSeriesID = 18)
		End If
		'Action Triggers'
		If (cf1) Then
			rc = False
			' CStr(rc) passes "False" here, since rc was just cleared; the rule number records
			' which rule caused the removal.
			AddHistoryLogEntryFilterRule(70470, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		' The AndAlso chain through cf6 joins negations, so any one matching answer turns every
		' later flag False and keeps rule 70472 from firing.
		Dim cf2 As Boolean = Not (winProps.iBasePType = WeltaRia.ProductTypes.PK3JambMount) AndAlso Not (winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)")
		Dim cf3 As Boolean = cf2 AndAlso Not (winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)")
		Dim cf4 As Boolean = cf3 AndAlso Not (winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)")
		Dim cf5 As Boolean = cf4 AndAlso Not (winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")
		Dim cf6 As Boolean = cf5 AndAlso Not (winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")
		'Action Triggers'
		If (cf6) Then
			rc = False
			AddHistoryLogEntryFilterRule(70472, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Rule 67702 removes the instruction for every series except 1 and 18; those two series leave
	''' rc True.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case745(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE745(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 1)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 18)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(67702, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Series decides the path. Outside series 1 and 18, only the glass-type test (rule 90715)
	''' applies. Inside them, the decision goes to the _R90717 helper. The two branches need
	''' disjoint series values, so at most one of them runs per call.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1137(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE1137(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 1)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 18)
		' Example: series 5 with glass type "Custom" makes cf3 False and keeps rc True; any other
		' glass type with series 5 fires 90715.
		Dim cf3 As Boolean = cf2 AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "Custom")
		'Action Triggers'
		If (cf3) Then
			rc = False
			AddHistoryLogEntryFilterRule(90715, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Dim cf4 As Boolean = (winProps.iSeriesID = 1)
		If Not (cf4) Then
			cf4 = (winProps.iSeriesID = 18)
		End If
		'Action Triggers'
		If (cf4) Then
			' rc is still True here, because cf3 can only be True outside series 1 and 18.
			' winProps is passed in so the helper reads and caches on the same property holder.
			rc = CSAssemblyInstructionFiltering_Case1137_R90717(SourceWindow, AssemblyID, InstructionID, rc, winProps)
		End If
		Return rc
	End Function

	''' <summary>
	''' Returns the incoming rc unchanged unless rule 90716 fires, so callers must pass in their
	''' current result. The condition is (exterior glass not Custom AND the exterior-row custom
	''' condition) OR (interior glass not Custom AND the interior-row custom condition). Each custom
	''' condition is evaluated only when its glass test passes.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1137_R90717(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, rc As Boolean, winProps As WindowInfo_WNAIE1137) As Boolean
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer = "Custom")
		If (cf1) Then
			' CFNotSet_ marks the cached custom-condition result as not yet computed. After one
			' CustomCondition call the flag is cleared, and later checks on the same winProps
			' reuse CF_ without evaluating again.
			If (winProps.CFNotSet_DoesAssemblyNameContainExteriorRow) Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			cf1 = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If
		' Reached when the exterior half failed, either on glass type or on the custom condition;
		' the interior half is the second operand of the OR.
		If Not (cf1) Then
			cf1 = Not (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer = "Custom")
			If (cf1) Then
				If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				cf1 = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(90716, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same series test as case 745, logged under rule 67891.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case750(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE750(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 1)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 18)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(67891, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same result as case 745 with the comparisons in the other order: only series 1 and 18 keep
	''' the instruction, and all others fire 74263.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case983(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE983(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 18)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 1)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(74263, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Combines grille and window data. Rule 67452 removes the instruction when the grille iGAI is
	''' 0 or any of five glazing or glass-type answers matches. Rule 86189 handles "Thermo Exterior
	''' &amp; Interior" glazing for series 1 or 18, gated by the interior-row custom condition.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case777(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim grill As WeltaRia.AGrilleApp = Nothing
		' The grille application gets its own property holder, so grillProps supplies iGAI while
		' winProps supplies the question answers.
		grill = win.Grilleapp
		Dim grillProps As New GrilleAppInfo_WNAIE777(grill)
		Dim winProps As New WindowInfo_WNAIE777(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = (grillProps.iGAI = 0)
		If Not (cf1) Then
			cf1 = (winProps.QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV5_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV4_Glass_GlassTypeAnswer = "Custom")
		End If
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(67452, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		' Each series branch tests the custom condition only after its series and glazing test
		' passes. If series 1 reaches the condition and it returns False, the series-18 branch
		' below fails its own series test, so the condition is not computed a second time.
		Dim cf2 As Boolean = (winProps.iSeriesID = 1) AndAlso (winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior")
		If (cf2) Then
			If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
				winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
			End If
			cf2 = winProps.CF_DoesAssemblyNameContainInteriorRow
		End If
		If Not (cf2) Then
			cf2 = (winProps.iSeriesID = 18) AndAlso (winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior")
			If (cf2) Then
				' The CFNotSet_ guard is repeated in this branch so that either branch can be the
				' first to compute and cache the interior-row result.
				If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				cf2 = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(86189, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Only the grille matters here: rule 67453 removes the instruction when the iGAI of the
	''' window's grille application is 0.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case776(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim grill As WeltaRia.AGrilleApp = Nothing
		grill = win.Grilleapp
		Dim grillProps As New GrilleAppInfo_WNAIE776(grill)
		'Condition Evaluations'
		Dim cf1 As Boolean = (grillProps.iGAI = 0)
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(67453, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Series 1 is removed under rule 73948; every other series keeps the instruction.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case825(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE825(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = (winProps.iSeriesID = 1)
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(73948, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Rule 70020 removes the instruction unless the footlock answer equals "Footlock", so an empty
	''' or different answer removes it.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case852(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE852(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV2_Hardware_FootlockAnswer = "Footlock")
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(70020, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same footlock test as case 852, logged under rule 71685.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case912(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE912(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV2_Hardware_FootlockAnswer = "Footlock")
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(71685, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Keeps the instruction only for the two mortise lock types; any other lock-type answer fires
	''' rule 69957.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case846(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE846(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV2_Hardware_LockTypeAnswer = "Mortise One Point")
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.QV2_Hardware_LockTypeAnswer = "Mortise Two Point")
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(69957, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Rule 71717 removes the instruction unless the sash-lock answer equals "Sash Lock".
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case916(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE916(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV2_Hardware_SashLockAnswer = "Sash Lock")
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(71717, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Rule 70021 fires when the security-bar answer is not "Security Bar". It also fires when that
	''' answer does match but the operating-panel answer is a center panel operating left or right.
	''' Example: "Security Bar" with "Center Panel Operating Right" is still removed.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case851(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE851(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.QV2_Hardware_SecurityBarAnswer = "Security Bar")
		If Not (cf1) Then
			cf1 = (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left")
		End If
		If Not (cf1) Then
			cf1 = (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")
		End If
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(70021, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Holds two independent rules. Rule 70738 fires for series other than 1 and 18. Rule 70749
	''' fires when the slider panel-set answer and the complete-door answer each match neither of
	''' their two listed values. Example: series 1 with panel sets "Interior Only" keeps rc True,
	''' while series 3 with the same answers fires only 70738.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case902(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE902(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 1)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 18)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(70738, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Dim cf3 As Boolean = Not (winProps.QV2_UnitType_SliderPanelSetsAnswer = "Exterior and Interior")
		Dim cf4 As Boolean = cf3 AndAlso Not (winProps.QV2_UnitType_SliderPanelSetsAnswer = "Interior Only")
		Dim cf5 As Boolean = cf4 AndAlso Not (winProps.QV4_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)")
		Dim cf6 As Boolean = cf5 AndAlso Not (winProps.QV4_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)")
		'Action Triggers'
		If (cf6) Then
			rc = False
			AddHistoryLogEntryFilterRule(70749, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same two tests as case 902, logged under rules 70739 and 70750.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case900(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE900(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 1)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 18)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(70739, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Dim cf3 As Boolean = Not (winProps.QV2_UnitType_SliderPanelSetsAnswer = "Exterior and Interior")
		Dim cf4 As Boolean = cf3 AndAlso Not (winProps.QV2_UnitType_SliderPanelSetsAnswer = "Interior Only")
		Dim cf5 As Boolean = cf4 AndAlso Not (winProps.QV4_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)")
		Dim cf6 As Boolean = cf5 AndAlso Not (winProps.QV4_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)")
		'Action Triggers'
		If (cf6) Then
			rc = False
			AddHistoryLogEntryFilterRule(70750, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' cf1 is a constant True, so every call returns False and logs rule 68818 without reading the
	''' window.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case817(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		'Condition Evaluations'
		Dim cf1 As Boolean = True
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(68818, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same unconditional removal as case 817, logged under rule 68819.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case818(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		'Condition Evaluations'
		Dim cf1 As Boolean = True
		'Action Triggers'
		If (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(68819, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Keeps the instruction only for series 19 and 24; all other series fire rule 70923.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case906(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE906(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 19)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 24)
		'Action Triggers'
		If (cf2) Then
			rc = False
			AddHistoryLogEntryFilterRule(70923, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Keeps the instruction only when the base product type name contains "sliding" in any letter
	''' case; otherwise rule 69203 fires. In Visual Basic, &lt;&gt; Nothing on a String is also
	''' False for an empty string, and AndAlso skips IndexOf in that case. As a result, both empty
	''' and missing names are removed. Example: "Sliding Patio" is kept and "Casement" is removed.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case834(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE834(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = ((winProps.sBasePType <> Nothing) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'Action Triggers'
		If Not (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(69203, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Same "sliding" substring test as case 834, logged under rule 70388.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case880(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE880(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = ((winProps.sBasePType <> Nothing) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'Action Triggers'
		If Not (cf1) Then
			rc = False
			AddHistoryLogEntryFilterRule(70388, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

	''' <summary>
	''' Keeps the instruction only for series 4, 5, 21 and 22; any other series fires rule 79425.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1038(SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		'Variable Initialization'
		Dim rc As Boolean = True
		Dim win = SourceWindow
		Dim winProps As New WindowInfo_WNAIE1038(win)
		'Condition Evaluations'
		Dim cf1 As Boolean = Not (winProps.iSeriesID = 5)
		Dim cf2 As Boolean = cf1 AndAlso Not (winProps.iSeriesID = 4)
		Dim cf3 As Boolean = cf2 AndAlso Not (winProps.iSeriesID = 21)
		Dim cf4 As Boolean = cf3 AndAlso Not (winProps.iSeriesID = 22)
		'Action Triggers'
		If (cf4) Then
			rc = False
			AddHistoryLogEntryFilterRule(79425, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove, BomHistoryTargets.Instruction)
		End If
		Return rc
	End Function

End Class
