' Builds a window part number for product case 407 by passing a running string, rc, through
' chained rule methods. Each method appends or replaces text and returns the new value, which the
' caller must store. GetWindowPartIDValue_Case407_R68292 starts a fresh LV__ number, adds an
' exterior aluminum color code from lookup table 487 and the fixed text C and VT, then branches on
' the Luma screen configuration to the track-digit methods and on the Luma frame vintage to the -I
' suffix. The track-digit methods choose a digit from the base product type and, for in-track
' products, from the screen option, the screen side and whether AssemblyID is 127 or 128. The
' other three methods add a --L or --R side suffix, taken from the screen side answer or from the
' assembly ID, and every change is followed by a history log entry while one BOMRule object is
' reconfigured and shared across all nested calls.
Imports System.Data.OleDb
Imports WeltaRia
Imports WeltaRia.DA2
Imports WeltaRia.DACSI
Imports WeltaRia.DAIM
Imports WeltaRia.DARevitAdapter
Imports WeltaRia.DARevitLibrary
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	' BillOfMaterials Class provides routines for applying BillOfMaterials and Packing standards
	Private Function GetWindowPartIDValue_Case407_R85718(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Appends --L or --R to rc according to the screen side answer, logging each under its own
		' rule number. strTempBomValue holds the added text so the log can record it, and an
		' answer other than Left or Right returns rc unchanged.
		Dim strTempBomValue As String = String.Empty
		' Rule 85714 Properties -- DESCRIPTION:Luma Screen Configuration is an Exterior Trim --
		oRule.SetMainProperties(85714, 0, 0, 407, 0, 0)
		' Rule 85714 is loaded into oRule before its answer is read, and the Right test below
		' reloads oRule as 85716 and reads the answer again. The two checks are therefore
		' independent, and for one answer at most one of them fires.
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left" Then
			strTempBomValue = "--L"
			rc &= strTempBomValue
			' The log call comes after the append, so it records the updated part number together
			' with the added text; for example, an incoming rc of X1 is logged as X1--L along with
			' --L.
			AddHistoryLogEntryStandardValueRule(85714, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If

		' Rule 85716 Properties -- DESCRIPTION:Luma Screen Configuration is an Exterior Trim --
		oRule.SetMainProperties(85716, 0, 0, 407, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right" Then
			strTempBomValue = "--R"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(85716, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If

		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R85720(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Chooses the side suffix from the assembly ID alone, without reading any answer: 127
		' gives --L (logged as rule 85719) and 128 gives --R (logged as rule 85721). Any other ID
		' returns rc unchanged.
		Dim strTempBomValue As String = String.Empty
		If AssemblyID = 127 Then
			strTempBomValue = "--L"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(85719, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		' These are separate If blocks, but AssemblyID cannot equal both values, so at most one
		' suffix is appended per call.
		If AssemblyID = 128 Then
			strTempBomValue = "--R"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(85721, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R85723(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Mirror image of GetWindowPartIDValue_Case407_R85720: here 127 gives --R (rule 85724) and
		' 128 gives --L (rule 85722). Using one method instead of the other flips the side on both
		' assemblies.
		Dim strTempBomValue As String = String.Empty
		If AssemblyID = 127 Then
			strTempBomValue = "--R"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(85724, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		If AssemblyID = 128 Then
			strTempBomValue = "--L"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(85722, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R68292(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Builds the body of the part number from scratch and then lets the screen configuration
		' and frame vintage rules add their endings. The incoming rc is overwritten below, so any
		' text a caller passes in does not survive.
		Dim strTempBomValue, strPVal As String
		strTempBomValue = String.Empty
		strPVal = ""
		' Rule 68292 Properties -- DESCRIPTION:SPEC  ---- , Lookup Property Aluminum Fin Rapid Ship2s Part Number (1) using Value of Exterior Trim is an Inside, then set --
		If True Then
			strTempBomValue = "LV__"
			' Plain assignment rather than &= makes LV__ the start of the number, which is why
			' this entry is logged as AddedPrefix while everything after it is AddedSuffix.
			rc = strTempBomValue
			AddHistoryLogEntryStandardValueRule(68290, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedPrefix, BomHistoryTargets.PartNumber, strTempBomValue)

			' DESCRIPTION:Slider Aluminum Exterior Color Code Simplified --
			oRule.SetMainProperties(83583, 0, 0, 407, 0, 0)

			' Set lookup table name 
			oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
			' The exterior aluminum base color answer is the key into lookup table 487, which was
			' set on oRule just above together with its display name.
			strPVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
			' Whatever the lookup returns is appended as it stands. With a returned code of AB,
			' the number reads LV__AB at this point and LV__ABCVT after the next two suffixes.
			strTempBomValue = DataAccess.LookupAttribute(strPVal, String.Empty, String.Empty, "487")
			rc &= strTempBomValue
			' Unlike the fixed suffixes, the lookup entry is logged with the table name rather
			' than the appended text.
			AddHistoryLogEntryLookupTableRule(83583, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified")


			strTempBomValue = "C"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(83585, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)

			' Add suffix without code
			strTempBomValue = "VT"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(68293, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If	' IfBlock

		' Rule 84093 Properties -- DESCRIPTION:NOT Luma Screen Configuration Equal to --
		oRule.SetMainProperties(84093, 0, 0, 0, 0, 0)
		' This test and the next compare the same Luma screen configuration answer with Interior
		' Track using <> and =, so for a given answer exactly one of the two track-digit methods
		' runs. oRule still carries the settings for 84093 or 84099 when that method begins.
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV5_Screen_LumaScreenConfigurationAnswer, RuleSections.Screen, "Screen", "Luma Screen Configuration")) <> "Interior Track" Then
			' NOT Luma Screen Configuration Equal to
			rc = GetWindowPartIDValue_Case407_R84093(AssemblyID, PartID, rc, oRule, winProps)
		End If

		' Rule 84099 Properties -- DESCRIPTION:Luma Screen Configuration Equal to --
		oRule.SetMainProperties(84099, 0, 0, 0, 0, 0)
		' The interior-track branch uses the same product types as the branch above but assigns
		' the Z3 and Z4 digits the other way round.
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV5_Screen_LumaScreenConfigurationAnswer, RuleSections.Screen, "Screen", "Luma Screen Configuration")) = "Interior Track" Then
			' Luma Screen Configuration Equal to
			rc = GetWindowPartIDValue_Case407_R84099(AssemblyID, PartID, rc, oRule, winProps)
		End If

		' Rule 80149 Properties -- DESCRIPTION:Luma Frame Equal to --
		oRule.SetMainProperties(80149, 0, 0, 0, 0, 0)
		' False OrElse only opens the chain. The -I suffix is added when the Luma frame vintage is
		' Insulbar Frame or Unanswered, and it always lands after the track digit because this
		' test runs last.
		If False _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_LumaFrameVintageAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV8_Frame_LumaFrameVintageAnswer, RuleSections.Screen, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_LumaFrameVintageAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV8_Frame_LumaFrameVintageAnswer, RuleSections.Screen, "Frame", "Luma Frame Vintage")) = "Unanswered") _
			Then
			' Luma Frame Equal to
			rc = GetWindowPartIDValue_Case407_R80149(AssemblyID, PartID, rc, oRule, winProps)
		End If


		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R84093(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Picks the track digit for the non-interior-track branch from the base product type. Z3
		' track appends 2 (rule 84096), Z4 track appends 3 (rule 84097), and CN in-track defers to
		' GetWindowPartIDValue_Case407_R84094, which reads the screen answers; any other product
		' type adds nothing.
		Dim strTempBomValue As String = String.Empty
		' Rule 84093 Properties -- DESCRIPTION:NOT Luma Screen Configuration Equal to --
		If winProps.iBasePType = ProductTypes.pwCNInTrack Then
			' The result must be assigned back to rc because the nested method returns a new
			' string rather than changing the caller's copy.
			rc = GetWindowPartIDValue_Case407_R84094(AssemblyID, PartID, rc, oRule, winProps)
		End If


		If winProps.iBasePType = ProductTypes.pwZ3Track Then
			strTempBomValue = "2"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84096, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If


		If winProps.iBasePType = ProductTypes.pwZ4Track Then
			strTempBomValue = "3"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84097, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If


		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R84094(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Decides between 2 and 3 for a CN in-track product outside the interior-track
		' configuration. Rule 84095 appends 2 for two screens, or when a single screen sits on the
		' same side as the assembly (128 with Right, 127 with Left). Rule 84092 appends 3 for no
		' screen, or when the single screen is on the other side.
		Dim strTempBomValue As String = String.Empty
		' Rule 84095 Properties -- DESCRIPTION:1--
		oRule.SetMainProperties(84095, 0, 0, 407, 0, 0)
		' AndAlso binds tighter than OrElse, so each nested group requires the assembly ID, screen
		' option and screen side to match together. For example, AssemblyID 128 with One Screen on
		' the Right takes this branch and appends 2, while the same answers with AssemblyID 127
		' fall to rule 84092 and append 3.
		If False _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "Two Screens") _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "Two Sliding Screens") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			Then
			strTempBomValue = "2"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84095, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If


		' Rule 84092 Properties -- DESCRIPTION:--
		oRule.SetMainProperties(84092, 0, 0, 407, 0, 0)
		' For one set of answers this condition and the one above do not overlap, so at most one
		' digit is added. Nothing is added when a one-screen option comes with an assembly other
		' than 127 or 128, with a side other than Left or Right, or with an option value that
		' neither rule lists.
		If False _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "No Screen") _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "None") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			Then
			strTempBomValue = "3"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84092, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If

		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R84099(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Interior-track counterpart of GetWindowPartIDValue_Case407_R84093: Z3 track appends 3
		' (rule 84102), Z4 track appends 2 (rule 84103), and CN in-track goes to
		' GetWindowPartIDValue_Case407_R84100. Other product types leave rc unchanged.
		Dim strTempBomValue As String = String.Empty
		If winProps.iBasePType = ProductTypes.pwCNInTrack Then
			rc = GetWindowPartIDValue_Case407_R84100(AssemblyID, PartID, rc, oRule, winProps)
		End If
		If winProps.iBasePType = ProductTypes.pwZ3Track Then
			strTempBomValue = "3"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84102, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		If winProps.iBasePType = ProductTypes.pwZ4Track Then
			strTempBomValue = "2"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84103, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If
		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R84100(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' Uses the same screen conditions as GetWindowPartIDValue_Case407_R84094 with the digits
		' reversed. Two screens, or a screen on the assembly's own side (128 Right, 127 Left),
		' give 3 under rule 84098; no screen, or a screen on the opposite side, gives 2 under rule
		' 84101.
		Dim strTempBomValue As String = String.Empty
		' Rule 84098 Properties -- DESCRIPTION:1--
		oRule.SetMainProperties(84098, 0, 0, 407, 0, 0)
		' Worked case: AssemblyID 127 with One Sliding Screen on the Left matches here and appends
		' 3, whereas the non-interior-track path appends 2 for the same answers.
		If False _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "Two Screens") _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "Two Sliding Screens") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			Then
			strTempBomValue = "3"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84098, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If


		' Rule 84101 Properties -- DESCRIPTION:--
		oRule.SetMainProperties(84101, 0, 0, 407, 0, 0)
		' As in the other in-track method, these conditions do not overlap with the ones above, so
		' for one set of answers at most one digit is appended.
		If False _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "No Screen") _
			OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "None") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			OrElse (False _
			  OrElse (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "One Sliding Screen") _
			  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", RuleVariableTypes.QV_EnumeratedAnswer, winProps.QV4_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") _
			Then
			strTempBomValue = "2"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(84101, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If

		Return rc
	End Function
	Private Function GetWindowPartIDValue_Case407_R80149(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC407) As String
		' The block always runs, so reaching this method is enough to append -I, which is logged
		' under rule 80152. After the earlier steps, a number such as LV__ABCVT2 ends as
		' LV__ABCVT2-I.
		Dim strTempBomValue As String = String.Empty
		' Rule 80151 Properties -- DESCRIPTION:SPEC  ---- rule is Only                 OLD: , Add suffix: If Luma Screen Configuration NOT equal to RETRO is an IN TRACK, then --
		If True Then
			strTempBomValue = "-I"
			rc &= strTempBomValue
			AddHistoryLogEntryStandardValueRule(80152, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedSuffix, BomHistoryTargets.PartNumber, strTempBomValue)
		End If	' IfBlock

		Return rc
	End Function
End Class
