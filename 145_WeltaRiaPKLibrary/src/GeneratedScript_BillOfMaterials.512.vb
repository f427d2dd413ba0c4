' Builds bill-of-materials part ID strings for windows by testing configured answers and joining
' fixed text fragments. Each fragment added in these functions gets one
' AddHistoryLogEntryStandardValueRule entry, which carries the rule id and the string built so
' far. The case-44 and case-45 functions take no answers into account and return one fixed part
' ID. The case-46 function reads the window's series ID and hands off to one of three rule
' helpers, passing the result string through them. The case-43 R80210 helper starts from a fixed
' prefix, may add colour codes, and always ends with a fixed suffix. Its colour tests are chained
' answer comparisons made through CSRuleVariableValue on one shared BOMRule, whose main properties
' are reset before each colour group.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text.RegularExpressions

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

	''' <summary>
	''' Builds the case-43 part ID by joining fragments in a fixed order: the "L---" prefix, then
	''' "WH", "BK" and "AN" only where their colour and paint answers match, then "SHSHANDLE" every
	''' time. The rc passed in is overwritten at the first step, and rc is ByVal, so only the return
	''' value carries the result. Example: exterior "White (K-1285)", screen "Follow Exterior Panel
	''' Color" and paint "No" match only the first white alternative, giving "L---WHSHSHANDLE".
	''' </summary>
	Private Function GetWindowPartIDValue_Case43_R80210(ByVal AssemblyID As Integer,  _
															ByVal PartID As Integer,  _
															ByVal rc As String,  _
															ByVal oRule As BOMRule,  _
															ByVal winProps As WindowInfo_WNPC43) As String


		' sText holds only the fragment chosen most recently, while rc builds up the whole part
		' ID.
		Dim sText As String = String.Empty

		'----- GROUP: Conditions for final answer -----
		Dim bRuleResult = True

		' bRuleResult was just set to True, so the prefix is always applied. It is logged with
		' action Used, while every later fragment is logged as Appended.
		If bRuleResult Then
            sText = "L---"
			' Plain assignment rather than &= makes the prefix replace whatever the caller passed
			' in rc.
			rc = sText

			' The entry records rule 82837, the current rc and the fragment text. Later entries
			' follow the same pattern with their own rule ids.
			Me.AddHistoryLogEntryStandardValueRule(   82837, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Used, _
										 BomHistoryTargets.Part, _
										 "L---" _
										 )
		End If

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		oRule.SetMainProperties(85616, 0, 0, 43, 0, 0)

		' ----- GROUP: White Parts ----- '

		' White Exterior

		bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
		' AndAlso stops the chain at the first failed comparison, so later answers are not read
		' once a check fails. With the three paint exclusions, this alternative holds only when
		' paint is none of "Exterior", "Yes (Exterior and Interior Same)" or "Yes (Exterior and
		' Interior Different)", for example "No".
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Exterior")
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")

		' White Interior

		If Not bRuleResult Then
			' This is reached only when the exterior alternative failed. It assigns bRuleResult
			' afresh instead of combining with it, so the interior test stands on its own.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
			' This mirrors the exterior test but excludes the "Interior" paint answer instead of
			' "Exterior".
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Interior")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")
		End If

		' White Interior, Screen Color Unanswered

		If Not bRuleResult Then
			' Third fallback: interior white with the screen colour answer literally "Unanswered".
			' No paint answer is checked here, so any paint value passes.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered")
		End If

		' Any one of the three white alternatives adds "WH", so "L---" becomes "L---WH".
		If bRuleResult Then
			sText = "WH"
			rc &= sText

			' The logged rc already includes the fragment just added, so the history shows the
			' part ID as it grows.
			Me.AddHistoryLogEntryStandardValueRule(   85616, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Appended, _
										 BomHistoryTargets.Part, _
										 "WH" _
										 )
		End If

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		oRule.SetMainProperties(85615, 0, 0, 43, 0, 0)

		' ----- GROUP: Brown Parts ----- '

		' Brown Exterior

		bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
		' The line above overwrote bRuleResult, so the white group's outcome has no effect on the
		' brown, black and special-paint alternatives that follow.
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")

		' Brown Interior

		If Not bRuleResult Then
			' Unlike the white group, the brown and black alternatives check no paint answer, only
			' base colour and screen colour.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
		End If

		' Brown Interior, Screen Color Unanswered

		If Not bRuleResult Then
			' Brown fallback for a screen colour of "Unanswered", matching the white and black
			' groups in shape.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered")
		End If

		' ----- GROUP: Black Parts ----- '

		' Black Exterior

		If Not bRuleResult Then
			' Brown, black and special-paint alternatives share one bRuleResult chain. A brown
			' match therefore skips every later check in this group, and all of them lead to the
			' same "BK" fragment.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")
		End If

		' Black Interior

		If Not bRuleResult Then
			' This is evaluated only if no brown alternative and not the black exterior
			' alternative matched.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
		End If

		' Black Interior, Screen Color Unanswered

		If Not bRuleResult Then
			' Black fallback for interior black with the screen colour answer "Unanswered".
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered")
		End If

		' ----- GROUP: Special Paint Parts ----- '

		If Not bRuleResult Then
			' The special-paint alternatives reuse the white base-colour test but reverse the
			' paint exclusions: paint must not be "Interior", "No" or "Unanswered". Example:
			' exterior White, screen following exterior and paint "Exterior" fail the white group
			' but pass here. When nothing else matches, that gives "L---BKSHSHANDLE".
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Interior")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "No")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Unanswered")
		End If

		If Not bRuleResult Then
			' Interior counterpart of the special-paint test, excluding "Exterior" paint where the
			' exterior version excludes "Interior".
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Exterior")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "No")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Discrete, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Unanswered")
		End If

		' "BK" is added once, whichever of the eight alternatives (three brown, three black, two
		' special-paint) matched first.
		If bRuleResult Then
			sText = "BK"
			rc &= sText

			Me.AddHistoryLogEntryStandardValueRule(   85615, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Appended, _
										 BomHistoryTargets.Part, _
										 "BK" _
										 )
		End If

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		oRule.SetMainProperties(85618, 0, 0, 43, 0, 0)

		' ----- GROUP: Clear Anodized Parts ----- '

		' Clear Exterior

		bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized")
		' The clear anodized group has the same three-alternative shape as brown and black:
		' exterior, interior, and interior with an unanswered screen colour. It checks no paint.
		bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")

		' Clear Interior

		If Not bRuleResult Then
			' This is reached only when the exterior clear test failed. It is judged on the
			' interior base colour and the screen answer alone.
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
		End If

		' Clear Interior, Screen Color Unanswered

		If Not bRuleResult Then
			' Fallback for interior "Clear Anodized" when the screen colour answer is
			' "Unanswered".
			bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Discrete, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized")
			bRuleResult = (bRuleResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_SliderScreenColorAnswer", RuleVariableTypes.Discrete, winProps.QV5_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered")
		End If

		' "AN" is added after any earlier fragments, so the order in rc is always prefix, WH, BK,
		' AN, suffix, with any middle fragment possibly absent.
		If bRuleResult Then
			sText = "AN"
			rc &= sText

			Me.AddHistoryLogEntryStandardValueRule(   85618, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Appended, _
										 BomHistoryTargets.Part, _
										 "AN" _
										 )
		End If

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		bRuleResult = True

		' bRuleResult was forced to True just above, with no colour test, so "SHSHANDLE" is always
		' the last fragment. It is logged under rule 82836.
		If bRuleResult Then
			sText = "SHSHANDLE"
			rc &= sText

			Me.AddHistoryLogEntryStandardValueRule(   82836, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Appended, _
										 BomHistoryTargets.Part, _
										 "SHSHANDLE" _
										 )
		End If

		' Not implementing default condition because: Conditions were found for each value.

		Return rc
	End Function

	''' <summary>
	''' For every window, case 44 returns exactly "AWHEELSCREEN-2" and logs it once under rule 8117
	''' with action Used. The window, its wrapping and its grille app are attached to a BOMRule in
	''' the same way as in the other cases.
	''' </summary>
	Private Function GetWindowPartIDValue_Case44(ByVal SourceWindow As WeltaRia.AWindow,  _
															ByVal AssemblyID As Integer,  _
															ByVal PartID As Integer) As String


		Dim oAWindow As WeltaRia.AWindow = SourceWindow
		Dim oMIREVELWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing

		' SourceWindow must not be Nothing: ParentWrapping and Grilleapp are read from it here,
		' before any rule is evaluated.
		oMIREVELWrapping = oAWindow.ParentWrapping
		oAGrilleApp = oAWindow.Grilleapp

		Dim oRule As New BOMRule()
		oRule.Window = oAWindow
		oRule.Wrapping = oMIREVELWrapping
		oRule.GrilleApp = oAGrilleApp

		Dim rc As String = String.Empty

		Dim sText As String = String.Empty

		' Not using a case statement because there is no 'if R', and the rule may be disabled.

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		Dim bRuleResult = True

		' The condition is the constant True, so this branch always runs. Because rc is assigned
		' rather than appended to, the result is exactly this fragment.
		If bRuleResult Then
			sText = "AWHEELSCREEN-2"
			rc = sText

			Me.AddHistoryLogEntryStandardValueRule(   8117, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Used, _
										 BomHistoryTargets.Part, _
										 "AWHEELSCREEN-2" _
										 )
		End If

		' Not implementing default condition because: Conditions were found for each value.

		Return rc
	End Function

	''' <summary>
	''' Same shape as case 44: every call returns "ASCREWSFA" and logs it under rule 8115.
	''' </summary>
	Private Function GetWindowPartIDValue_Case45(ByVal SourceWindow As WeltaRia.AWindow,  _
															ByVal AssemblyID As Integer,  _
															ByVal PartID As Integer) As String


		Dim oAWindow As WeltaRia.AWindow = SourceWindow
		Dim oMIREVELWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing

		' As in case 44, this reads SourceWindow's members, so a window of Nothing fails here
		' before any logging.
		oMIREVELWrapping = oAWindow.ParentWrapping
		oAGrilleApp = oAWindow.Grilleapp

		Dim oRule As New BOMRule()
		oRule.Window = oAWindow
		oRule.Wrapping = oMIREVELWrapping
		oRule.GrilleApp = oAGrilleApp

		Dim rc As String = String.Empty

		Dim sText As String = String.Empty

		' Not using a case statement because there is no 'if R', and the rule may be disabled.

		'============================================================
		' Evaluate Conditions for each Value
		'============================================================
		Dim bRuleResult = True

		' Always taken. rc becomes exactly "ASCREWSFA", replacing its empty starting value.
		If bRuleResult Then
			sText = "ASCREWSFA"
			rc = sText

			Me.AddHistoryLogEntryStandardValueRule(   8115, _
										 rc, _
										 AssemblyID, _
										 -1, _
										 PartID, _
										 -1, _
										 BomHistoryActions.Used, _
										 BomHistoryTargets.Part, _
										 "ASCREWSFA" _
										 )
		End If

		' Not implementing default condition because: Conditions were found for each value.

		Return rc
	End Function

	''' <summary>
	''' Case 46 picks a rule helper by the window's series ID. sText starts empty, and each helper
	''' that runs gets the current value and returns the replacement.
	''' </summary>
	Private Function GetWindowPartIDValue_Case46(ByVal SourceWindow As WeltaRia.AWindow,  _
															ByVal AssemblyID As Integer,  _
															ByVal PartID As Integer) As String


		Dim oAWindow As WeltaRia.AWindow = SourceWindow
		Dim oMIREVELWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing

		oMIREVELWrapping = oAWindow.ParentWrapping
		oAGrilleApp = oAWindow.Grilleapp

		Dim oRule As New BOMRule()
		oRule.Window = oAWindow
		oRule.Wrapping = oMIREVELWrapping
		oRule.GrilleApp = oAGrilleApp

		' properties wraps the window and supplies iSeriesID for the tests below. The same
		' instance is passed to whichever helper runs.
		Dim properties As New WindowInfo_WNPC46(oAWindow)

		' The lookup attributes are built once per call from SourceWindow and AssemblyID and
		' shared with all three helpers.
		Dim oLU_BOM As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		Dim sText As String = String.Empty

		' bRuleResult has no starting value here, because each rule assigns it before testing it.
		Dim bRuleResult As Boolean

		' Rule 72535
		'================================================================================================================================
		' Part ID = [LU_BOM.AWNGCC71_AWNPCJ2_OPP] If ( [WINDOW.SERIESID] <> [Constant.CON_Series_Axis_Tempered_29] AND [WINDOW.SERIESID] <> [Constant.CON_Series_Horizon_Tempered_60] )
		'================================================================================================================================

		'============================================================
		' Evaluate WindowCondition for the Rule
		'============================================================
		bRuleResult = (properties.iSeriesID <> 1 AndAlso properties.iSeriesID <> 18)

		' The three series tests do not overlap: 1 and 18 each select their own rule, and any
		' other ID selects this one. For example, series ID 5 runs only R72535.
		If bRuleResult Then
			' sText goes in as String.Empty, since no earlier rule in this function can have
			' changed it, and is replaced by the helper's return value.
			sText = GetWindowPartIDValue_Case46_R72535(AssemblyID, PartID, sText, oRule, properties, oLU_BOM)
		End If

		' Rule 67053
		'================================================================================================================================
		' Part ID = [LU_BOM.AWNSBC77_AWNPKJ_TEMPERED] If ( [WINDOW.SERIESID] = [Constant.CON_Series_Horizon_Tempered_60] )
		'================================================================================================================================

		'============================================================
		' Evaluate WindowCondition for the Rule
		'============================================================
		bRuleResult = (properties.iSeriesID = 18)

		' This is true only for series ID 18, which the first rule's condition excluded.
		If bRuleResult Then
			' The result of R67053 replaces sText. Because the conditions do not overlap, no
			' earlier rule's output is lost.
			sText = GetWindowPartIDValue_Case46_R67053(AssemblyID, PartID, sText, oRule, properties, oLU_BOM)
		End If

		' Rule 70028
		'============================================================================================
		' Part ID = [LU_BOM.AWNPKM_NO_TEMPERED] If ( [WINDOW.SERIESID] = [Constant.CON_Series_Axis_Tempered_29] )
		'============================================================================================

		'============================================================
		' Evaluate WindowCondition for the Rule
		'============================================================
		bRuleResult = (properties.iSeriesID = 1)

		' This is true only for series ID 1, the other value the first rule excluded.
		If bRuleResult Then
			' Same pattern again: the helper gets the current sText and its return value becomes
			' the result.
			sText = GetWindowPartIDValue_Case46_R70028(AssemblyID, PartID, sText, oRule, properties, oLU_BOM)
		End If

		' Returns whatever the helper that ran produced. sText changes only inside a taken branch.
		Return sText
	End Function

End Class
