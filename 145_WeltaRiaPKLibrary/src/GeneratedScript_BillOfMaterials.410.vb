' Builds the part-ID value string for window case 499 in a bill of materials by running chained
' rule functions, each of which takes the current code string, may extend it and returns the
' result. Entry functions branch on the product type, the assembly ID, custom conditions or
' questionnaire answers, and hand the same string, rule object and window properties down to more
' specific functions. Before most conditions, a call to oRule.SetMainProperties records the rule
' being evaluated, and every change to the string is logged through
' AddHistoryLogEntryStandardValueRule. Callers must assign each return value back to rc, because
' the string is passed by value.
#Region " Option Statements "
Option Strict On
Option Explicit On
#End Region

#Region " Imports Statements "
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Imports WeltaRia.BL
Imports WeltaRia.BL.DAL
Imports WeltaRia.Interface
Imports WeltaRia.Interface.Enumerations
#End Region

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " Window Part WNPC499 Value Routines "


	''' <summary>
	''' Handles assemblies 130 and 169 against the keyed-option answer. The two Ifs are independent,
	''' so the result depends on both inputs. Assembly 130 with "With Keylock" gets "R". Assembly
	''' 500 with "With Keylock" gets "V", because the second test passes on the assembly alone.
	''' Assembly 130 with any answer other than "With Keylock" or "No Key Lock", such as
	''' "Unanswered", gets nothing added.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R89200(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 89201
		Dim RuleValue As String = String.Empty


		' The rule ID is set before the condition so the CSRuleVariableValue calls that follow are
		' evaluated under rule 89201. The same assembly-and-answer test is repeated for each
		' accepted assembly.
		oRule.SetMainProperties(89201, 0, 0, 499, 0, 0) '4490 - If MP6 Assembly  and QV7_Hardware_KeyedOptionAnswer = "With Keylock" Then Rule  - - -R  Else Rule  - - -V , and ....
		If ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock")) OrElse _
			((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock")) Then
			RuleValue = "R"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89201, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "R")
		End If

		' Rule 89202 is set again, so evaluation of this second condition is recorded against it
		' rather than against 89201.
		oRule.SetMainProperties(89202, 0, 0, 499, 0, 0)
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "No Key Lock")) OrElse _
			((AssemblyID <> 169) AndAlso (AssemblyID <> 130)) Then
			RuleValue = "V"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89202, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "V")
		End If
		' The caller must keep this return value, since appending to the by-value rc changes only
		' the local copy.
		Return rc
	End Function
	
	''' <summary>
	''' Depends only on the keyed-option answer and ignores the assembly. "With Keylock" appends "R"
	''' and "No Key Lock" appends "V". Any other answer leaves rc unchanged, so neither letter is
	''' added even though the existing comment describes an else branch.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R89203(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 89204
		Dim RuleValue As String = String.Empty

		oRule.SetMainProperties(89204, 0, 0, 499, 0, 0) '4490 - If QV7_Hardware_KeyedOptionAnswer = "With Keylock" Then Rule - - -R	 Else Rule - - V 
		If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock" Then
			RuleValue = "R"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89204, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "R")
		End If

		' The test is a separate If, not an ElseIf. At most one letter is added only because the
		' two compared answers differ.
		oRule.SetMainProperties(89205, 0, 0, 499, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "No Key Lock" Then
			RuleValue = "V"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89205, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "V")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Follows the same pattern as R89200, but for assemblies 172 and 174 and with "H" as the
	''' alternative letter. Assembly 172 with "With Keylock" gives "R". Assembly 100 with any answer
	''' gives "H". Assembly 174 with an answer such as "Unanswered" adds nothing.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R89206(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 89207
		Dim RuleValue As String = String.Empty


		' The "With Keylock" comparison is only reached when the assembly test succeeds, because
		' AndAlso short-circuits.
		oRule.SetMainProperties(89207, 0, 0, 499, 0, 0) '4491 - If Assembly is Sc6 or Sc7 and answer is "With Keylock" then rule - - -R  Else Rule - - - - H
		If ((AssemblyID = 172) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock")) OrElse _
			((AssemblyID = 174) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock")) Then
			RuleValue = "R"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89207, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "R")
		End If

		' The "No Key Lock" test runs first, so the answer is read for every assembly before the
		' assembly exclusion is checked.
		oRule.SetMainProperties(89208, 0, 0, 499, 0, 0)
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "No Key Lock")) OrElse _
			((AssemblyID <> 172) AndAlso (AssemblyID <> 174)) Then
			RuleValue = "H"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(89208, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "H")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Routes on winProps.iBasePType to the cooling tower, AHU or humidifier branch. All three Ifs
	''' test the same field, so distinct product types select at most one branch. Any other type
	''' returns rc untouched.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87103(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String


		' Each branch reassigns rc from the delegate's return so that the codes the delegate
		' appended are kept.
		If winProps.iBasePType = ProductTypes.CoolingTower Then
			rc = GetWindowPartIDValue_Case499_R87106(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If winProps.iBasePType = ProductTypes.AHU Then
			rc = GetWindowPartIDValue_Case499_R87104(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If winProps.iBasePType = ProductTypes.Humidifier Then
			rc = GetWindowPartIDValue_Case499_R87107(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function
	
	''' <summary>
	''' Splits the assemblies into a right-hand group (130, 169) and a left-hand group (131, 170).
	''' Only the matching group's screen-side check runs. Assemblies outside both groups return rc
	''' unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87106(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String


		' No rule ID is set here, so oRule still holds whatever the last SetMainProperties call
		' left until the delegate sets its own.
		If ((AssemblyID = 130)) OrElse _
			((AssemblyID = 169))  Then
			rc = GetWindowPartIDValue_Case499_R87110(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If ((AssemblyID = 131)) OrElse _
			((AssemblyID = 170))  Then
			rc = GetWindowPartIDValue_Case499_R87111(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Appends "KY" when either the screen-side answer or the 2+2 panel-setup answer is "Right".
	''' The 2+2 answer is read only if the screen-side answer is not "Right", because OrElse
	''' short-circuits.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87110(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87102
		Dim RuleValue As String = String.Empty


		oRule.SetMainProperties(87102, 0, 0, 499, 0, 0) '3900 - If answer = "Right" then Rule  - - KY (Not divisional Door Wall Tower)
		' Both question variables are evaluated under rule 87102, which is set just above.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_2Plus2PanelSetupAnswer, RuleSections.Screen, "Screen", "2Plus2 Panel Setup")) = "Right") Then
			RuleValue = "KY"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87102, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "KY")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Mirrors R87110 for the left-hand assemblies. "KY" is appended when either screen answer is
	''' "Left", and the change is logged under rule 87109.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87111(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87109
		Dim RuleValue As String = String.Empty


		oRule.SetMainProperties(87109, 0, 0, 499, 0, 0) '3900 - If answer = "Left" then rule - - KY  (Not divisional door wall tower)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_2Plus2PanelSetupAnswer, RuleSections.Screen, "Screen", "2Plus2 Panel Setup")) = "Left") Then
			RuleValue = "KY"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87109, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "KY")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Chooses the AHU sub-rule from the operating-panel exterior-view answer. "Left &amp; Right
	''' Operating Panels" goes to R87156, and either centre-panel answer goes to R87157. Any other
	''' answer leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87104(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String


		' These routing rules pass 0 instead of 499 as the fourth SetMainProperties argument,
		' unlike the rules that append values.
		oRule.SetMainProperties(87156, 0, 0, 0, 0, 0) '3899 - If answer = "Left & Right Operating Panels" then rule - - - KY (FRONT VIEW)
		If CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
			winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
			rc = GetWindowPartIDValue_Case499_R87156(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		' The question variable is built and evaluated up to twice, once for each centre-panel
		' answer. The second check is skipped if the first matches.
		oRule.SetMainProperties(87157, 0, 0, 0, 0, 0) '3899 - if answer = "Center Panel Operating Left" or answer = "Center Panel Operating Right" then rule - - - - KY (Front View)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
			winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
			winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
			rc = GetWindowPartIDValue_Case499_R87157(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Appends "KY" only for assemblies 130 and 169. It makes no SetMainProperties call of its own,
	''' so oRule still carries rule 87156 from the caller while this runs.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87156(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87105
		Dim RuleValue As String = String.Empty


		' The history entry is logged under ID 87105, which differs from the routing rule ID 87156
		' that was set on oRule.
		If ((AssemblyID = 130)) OrElse _
			((AssemblyID = 169))  Then
			RuleValue = "KY"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87105, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "KY")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Appends "KY" only for assemblies 132 and 171, logged under ID 87155. oRule still holds 87157
	''' from R87104.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87157(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87155
		Dim RuleValue As String = String.Empty


		If ((AssemblyID = 132)) OrElse _
			((AssemblyID = 171))  Then
			RuleValue = "KY"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87155, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "KY")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Appends "KY" for assemblies 172 and 174. It is reached from R87103 without any
	''' SetMainProperties call, so oRule keeps whatever rule ID was set before.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87107(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87108
		Dim RuleValue As String = String.Empty


		If ((AssemblyID = 172)) OrElse _
			((AssemblyID = 174))  Then
			RuleValue = "KY"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87108, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "KY")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Applies the exterior-row and interior-row branches, then the lock-type suffixes, then the
	''' keylock branch, in that order. That order fixes where each fragment sits in rc. If both name
	''' conditions are true, both branches run in sequence, and the interior branch sees the
	''' exterior branch's result.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87132(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim RuleValue As String = String.Empty


		' The custom condition is computed once per winProps and cached. The CFNotSet flag is
		' cleared after the first evaluation, so later calls with the same winProps reuse
		' CF_DoesAssemblyNameContainExteriorRow instead of calling CustomCondition again.
		If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
			winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
		End If
		' The cached value is read here even when it was computed on an earlier call.
		If winProps.CF_DoesAssemblyNameContainExteriorRow = True Then
			rc = GetWindowPartIDValue_Case499_R87133(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		' The interior-row flag is cached the same way, independently of the exterior flag.
		If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
			winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
		End If
		If winProps.CF_DoesAssemblyNameContainInteriorRow = True Then
			rc = GetWindowPartIDValue_Case499_R87137(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		' "HBP" and "DBP" come from different answers to the same lock-type question, so at most
		' one of them is appended.
		oRule.SetMainProperties(87143, 0, 0, 499, 0, 0) '4089 - If QV2_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate" Then Rule  - - HBP	
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" Then
			RuleValue = "HBP"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87143, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "HBP")
		End If

		' In the compared text the doubled quotes are VB escapes, so the answer matched is
		' Standard w/ "D" Backplate with literal quote marks.
		oRule.SetMainProperties(87144, 0, 0, 499, 0, 0) '4089 - If QV2_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" Then Rule  - - DBP	
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" Then
			RuleValue = "DBP"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87144, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "DBP")
		End If

		' This is the only step that uses the keyed-option question here. It delegates the keylock
		' handling, with the current rc, to R87145.
		oRule.SetMainProperties(87145, 0, 0, 0, 0, 0) '4090 - If answer for question (QV7) = "With Keylock" then Rule - -
		If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.Hardware, "Hardware", "Keyed Option")) = "With Keylock" Then
			rc = GetWindowPartIDValue_Case499_R87145(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Groups the paint answer into two sets. "No", "Unanswered" and "Interior" go to R87191, and
	''' "Exterior" and both "Yes" answers go to R87193. Any other answer matches neither group and
	''' returns rc as received.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87133(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String


		' Each OrElse operand builds a fresh RuleVariable and re-reads the answer, so up to three
		' evaluations happen under rule 87191.
		oRule.SetMainProperties(87191, 0, 0, 0, 0, 0) '3870 - If answer = "No" or "Unanswered" or "Interior" then rule - - - - 
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Unanswered") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior") Then
			rc = GetWindowPartIDValue_Case499_R87191(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		' The two sets share no answer, so at most one of the two delegates runs.
		oRule.SetMainProperties(87193, 0, 0, 0, 0, 0) '3870 - If QV4_ColorFinish_PaintAnswer = "Exterior" OR "Yes (Exterior and Interior Same)" OR "Yes (Exterior And Interior Different)" Then
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
			rc = GetWindowPartIDValue_Case499_R87193(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Unlike the other value functions, the first two rules replace rc instead of appending, and
	''' they log with BomHistoryActions.Update. The colour suffixes then append. Examples: "White
	''' (K-1285)" gives "S---VW" and nothing after it. "Commercial Brown (K-7390)" gives "L---" and
	''' then "L---BR". "Clear Anodized" gives "L---AN". "Unanswered" leaves the incoming rc
	''' unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87191(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim DebugRuleID As Integer = 87130
		Dim RuleValue As String = String.Empty


		' Assigning "S---VW" discards everything appended to rc earlier in the chain.
		oRule.SetMainProperties(87130, 0, 0, 499, 0, 0) '3847 - If QV6_BaseColor_ExteriorAluminumBaseColorAnswer =   "White (K-1285)" Then Rule  - - - - S---VW
		If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
			RuleValue = "S---VW"
			' rc is overwritten here instead of appended to, which is why the history action is
			' Update rather than Add.
			rc = RuleValue
			AddHistoryLogEntryStandardValueRule(87130, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Update, BomHistoryTargets.WindowValue, "S---VW")
		End If

		' Any answered colour other than white resets rc to "L---", including colours with no
		' suffix rule below. Because the test includes "Unanswered", an unanswered colour skips
		' the reset.
		oRule.SetMainProperties(87131, 0, 0, 499, 0, 0) '3847 - Else If Answer <> "White (K-1285)" AND <> "Unanswered" then rule - - - - L---
		If (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)") AndAlso _
			(CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) <> "Unanswered") Then
			RuleValue = "L---"
			rc = RuleValue
			AddHistoryLogEntryStandardValueRule(87131, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Update, BomHistoryTargets.WindowValue, "L---")
		End If

		' The brown, black and anodized rules run after the "L---" reset. Their suffixes therefore
		' follow "L---", and the comparisons exclude white, so a suffix is never added after
		' "S---VW".
		oRule.SetMainProperties(87134, 0, 0, 499, 0, 0) '3847 - If QV6_BaseColor_ExteriorAluminumBaseColorAnswer =  "Commercial Brown (K-7390)" Then Rule  - - - - BR
		If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
			RuleValue = "BR"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87134, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "BR")
		End If

		oRule.SetMainProperties(87135, 0, 0, 499, 0, 0) '3847 - If QV6_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" Then Rule  - - - - BK
		If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
			RuleValue = "BK"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87135, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "BK")
		End If

		oRule.SetMainProperties(87136, 0, 0, 499, 0, 0) '3847 - If QV6_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" Then Rule  - - - - AN
		If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
			winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
			RuleValue = "AN"
			rc &= RuleValue
			AddHistoryLogEntryStandardValueRule(87136, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowValue, "AN")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Routes on the complete-door answer. "Complete Door (2 Sets of Panel)" goes to R87463 and
	''' "Half Door (1 Set of Panel)" goes to R87464. Any other answer returns rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case499_R87193(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String


		' The rule ID is set to 87463 before the test and then passed to the delegate with the
		' same oRule.
		oRule.SetMainProperties(87463, 0, 0, 0, 0, 0) '4274 - If QV14_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" Then Rule - - 
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, _
			winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.Frame, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
			rc = GetWindowPartIDValue_Case499_R87463(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		' This is a separate If, but it compares a different answer from the previous one, so only
		' one delegate can run.
		oRule.SetMainProperties(87464, 0, 0, 0, 0, 0) '4274 - If QV14_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then Rule - - 
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, _
			winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.Frame, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
			rc = GetWindowPartIDValue_Case499_R87464(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function
	

#End Region
End Class
