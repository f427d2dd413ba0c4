' Builds bill-of-materials part-ID strings for a window, with one private function per case
' number. Each case function points a fresh BOMRule at the window, its parent wrapping and its
' grille app, and takes a WindowInfo snapshot of the window's properties. It then either hands off
' to a sub-rule chosen by series or product type, or assembles the code inline from constants,
' table lookups, question answers and custom functions. Sub-rules receive rc and return it, so
' when no condition matches, the caller's value passes through unchanged. Every segment is logged
' right after it lands in rc: segments that replace rc are logged with Insert, and appended
' segments with DoNotInsert.
#Region "Imports"
Imports System
Imports System.Math

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule

Imports WeltaRia
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
#End Region

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

		''' <summary>
		''' Dispatches on series ID: series 5, 4, 2 and 19 go to R90693, and series 21 to 24 go to
		''' R90694. The two sets are disjoint, so at most one sub-rule runs, and any other series
		''' returns the empty string. SourceWindow is dereferenced straight away through
		''' ParentWrapping, so passing Nothing raises a NullReferenceException.
		''' </summary>
		Private Function GetWindowPartIDValue_Case399(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC399

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				' The rule object carries the window context into the sub-rules, which receive it
				' as a parameter alongside winProps.
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				winProps = New WindowInfo_WNPC399(oWin)
				If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) Then
				' rc is still empty here, so this sub-rule's result is the whole return value.
				rc = GetWindowPartIDValue_Case399_R90693(AssemblyID, PartID, rc, oRule, winProps)
				End If
				If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
				rc = GetWindowPartIDValue_Case399_R90694(AssemblyID, PartID, rc, oRule, winProps)
				End If
			Return rc
		End Function

		''' <summary>
		''' Only assembly 127 or 128 gives a code: 127 yields "R---WFBSEFXL" and 128 yields
		''' "R---WFBSEFXR". Any other AssemblyID returns rc as passed in, which is empty when the
		''' caller is Case399.
		''' </summary>
		Private Function GetWindowPartIDValue_Case399_R90693(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC399) As String
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
		If (AssemblyID = 127) Then
			sValue = "R---WFBSEFXL"

			rc = sValue		
			' The history entry records the rule ID, the code now in rc, the assembly and part,
			' and the constant that was applied.
			AddHistoryLogEntryStandardValueRule (90691, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---WFBSEFXL") 
		End If
		If (AssemblyID = 128) Then
			sValue = "R---WFBSEFXR"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (90704, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---WFBSEFXR") 
		End If

			Return rc
		End Function

		''' <summary>
		''' The condition is constant, so any call replaces rc with "A---WFBSEFX" and logs it under
		''' rule 90695.
		''' </summary>
		Private Function GetWindowPartIDValue_Case399_R90694(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC399) As String
			'Response- A---WFBSEFX
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
		If (True) Then
			sValue = "A---WFBSEFX"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (90695, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "A---WFBSEFX") 
		End If

			Return rc
		End Function

		''' <summary>
		''' Uses the same series split as Case399: series 5, 4, 2 and 19 take R90701, and series 21
		''' to 24 take R90703. Other series return an empty string.
		''' </summary>
		Private Function GetWindowPartIDValue_Case398(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC398

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				winProps = New WindowInfo_WNPC398(oWin)
				If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) Then
				rc = GetWindowPartIDValue_Case398_R90701(AssemblyID, PartID, rc, oRule, winProps)
				End If
				If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
				rc = GetWindowPartIDValue_Case398_R90703(AssemblyID, PartID, rc, oRule, winProps)
				End If
			Return rc
		End Function

		''' <summary>
		''' Unconditionally replaces rc with "R---WFBSIMO" and logs it under rule 90700.
		''' </summary>
		Private Function GetWindowPartIDValue_Case398_R90701(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC398) As String
			'Response- R---WFBSIMO
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
		If (True) Then
			sValue = "R---WFBSIMO"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (90700, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---WFBSIMO") 
		End If

			Return rc
		End Function

		''' <summary>
		''' Starts from "A---WFBSIMO" and may then replace it outright, not append to it, depending
		''' on the paint answer. For example, a paint answer of "Interior" returns "A---BFBSIMO",
		''' while any answer outside the three listed keeps "A---WFBSIMO". Both outcomes leave a
		''' history entry for the first constant, and the override adds a second entry.
		''' </summary>
		Private Function GetWindowPartIDValue_Case398_R90703(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC398) As String
			'Response- A---WFBSIMO
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
		If (True) Then
			sValue = "A---WFBSIMO"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (90697, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "A---WFBSIMO") 
		End If


		' Sets the rule's main properties to ID 90702 and case 398 before the answer is read,
		' matching the ID used when the override is logged below.
		oRule.SetMainProperties(90702, 0, 0,398, 0,0)

		' The paint answer is read again for each comparison. OrElse stops at the first match, so
		' a later comparison runs only when the earlier ones fail.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish","Paint")) ="Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish","Paint")) ="Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish","Paint")) ="Yes (Exterior and Interior Different)") Then
				sValue = "A---BFBSIMO"

				rc = sValue		
				AddHistoryLogEntryStandardValueRule (90702, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "A---BFBSIMO") 
			End If
			Return rc
		End Function

		''' <summary>
		''' Joins three parts: "HA___", then the value looked up in table 381 for the weatherstrip
		''' colour answer, then "POLYFLEX-1C". A lookup result of, say, "BK" gives
		''' "HA___BKPOLYFLEX-1C". If the lookup yields an empty string or Nothing, the VB &amp;
		''' operator treats it as empty and the result is "HA___POLYFLEX-1C".
		''' </summary>
		Private Function GetWindowPartIDValue_Case387(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC387

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				Dim sLookupValue As String
				Dim sLookupRC As String = String.Empty
				sLookupValue = ""
				winProps = New WindowInfo_WNPC387(oWin)
		If (True) Then
			sValue = "HA___"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (62432, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "HA___") 
		' The rule ID and lookup table must be set on oRule before CSRuleVariableValue reads the
		' answer, because the read takes oRule as its context.
		oRule.SetMainProperties(62433,0,0,387,0,0)
		oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
		sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.One, "Frame","Weatherstrip Color"))

		' The answer string is the key into lookup attribute table "381", and the two empty
		' strings fill the other key arguments.
		sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "381")

		rc &= sValue		
		' Logged as a lookup-table rule rather than a standard value, with the table's description
		' as the applied value.
		AddHistoryLogEntryLookupTableRule (62433, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "Frame WeatherStrip Color Code") 
			sValue = "POLYFLEX-1C"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (62434, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "POLYFLEX-1C") 
		End If
			Return rc
		End Function

		''' <summary>
		''' Always returns "Labour" and logs it under rule 62747. No window properties are
		''' consulted.
		''' </summary>
		Private Function GetWindowPartIDValue_Case390(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As Object

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
			Dim sPartCode As String = String.Empty

		If (True) Then
			sValue = "Labour"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (62747, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "Labour") 
		End If

			Return rc
		End Function

		''' <summary>
		''' Always returns "HV-79WVEDGECAP" under rule 66120, whatever the window's properties are.
		''' </summary>
		Private Function GetWindowPartIDValue_Case391(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As Object

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
			Dim sPartCode As String = String.Empty

		If (True) Then
			sValue = "HV-79WVEDGECAP"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (66120, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "HV-79WVEDGECAP") 
		End If

			Return rc
		End Function

		''' <summary>
		''' Builds "R---WFBWS-" and then appends a single digit chosen by jamb width: "5" up to and
		''' including 5.375, and "7" above it. For example, a width of 5.375 gives "R---WFBWS-5" and
		''' a width of 6 gives "R---WFBWS-7".
		''' </summary>
		Private Function GetWindowPartIDValue_Case392(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC392

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
			Dim sPartCode As String = String.Empty

				winProps = New WindowInfo_WNPC392(oWin)
		If (True) Then
			sValue = "R---" 

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (66314, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---") 
			sValue = "WFBWS-" 

			rc &= sValue	
			AddHistoryLogEntryStandardValueRule (85548, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "WFBWS-") 
		End If
		oRule.SetMainProperties(66317,0,0,392,0,0)
		' The float is turned into a string with CStr for the rule variable and back with CDbl for
		' the comparison. An answer that CDbl cannot parse throws InvalidCastException instead of
		' skipping the branch.
		If (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV2_Frame_JambWidthFloatValue), RuleSections.None, "Frame","Jamb Width"))) <=5.375) Then
			sValue = "5"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (66317, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "5") 
		End If
		oRule.SetMainProperties(66318,0,0,392,0,0)
		' This test is the exact complement of the one above, so for any parseable width exactly
		' one digit is appended.
		If (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV2_Frame_JambWidthFloatValue), RuleSections.None, "Frame","Jamb Width"))) >5.375) Then
			sValue = "7"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (66318, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "7") 
		End If
			Return rc
		End Function

		''' <summary>
		''' Only product type 24 produces a code. Every other iPType returns an empty string without
		''' reading any answers.
		''' </summary>
		Private Function GetWindowPartIDValue_Case393(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC393

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				winProps = New WindowInfo_WNPC393(oWin)
				If (winProps.iPType = 24) Then
				rc = GetWindowPartIDValue_Case393_R66326(AssemblyID, PartID, rc, oRule, winProps)
				End If
			Return rc
		End Function

		''' <summary>
		''' Builds "R---WFFPS--" and appends "L" or "R" according to the operating-panel answer,
		''' giving for example "R---WFFPS--L" for a left panel. An answer matching neither text
		''' leaves the code without a side letter.
		''' </summary>
		Private Function GetWindowPartIDValue_Case393_R66326(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC393) As String
			'Response- R---WFFPS
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
		If (True) Then
			sValue = "R---"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (66320, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---") 
			sValue = "WFFPS--"

			rc &= sValue	
			AddHistoryLogEntryStandardValueRule (85550, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "WFFPS--") 
		End If
		' The rule ID is reset before each comparison so that each answer read carries the ID of
		' the branch it decides.
		oRule.SetMainProperties(66323,0,0,393,0,0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type","Operating Panel (Exterior View)")) ="Left Operating Panel (Exterior View)") Then
			sValue = "L"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (66323, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "L") 
		End If
		oRule.SetMainProperties(66324,0,0,393,0,0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type","Operating Panel (Exterior View)")) ="Right Operating Panel (Exterior View)") Then
			sValue = "R"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (66324, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "R") 
		End If

			Return rc
		End Function

		''' <summary>
		''' Lets only series 2, 19, 5, 6, 4 and 21 to 24 reach the sub-rule, which then filters
		''' further on product type.
		''' </summary>
		Private Function GetWindowPartIDValue_Case394(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC394

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				winProps = New WindowInfo_WNPC394(oWin)
				If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
				rc = GetWindowPartIDValue_Case394_R66328(AssemblyID, PartID, rc, oRule, winProps)
				End If
			Return rc
		End Function

		''' <summary>
		''' Returns "R---WFBTS" only for product type 24 or 25. Otherwise rc comes back unchanged,
		''' which is empty when called from Case394.
		''' </summary>
		Private Function GetWindowPartIDValue_Case394_R66328(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC394) As String
			'Response- R---WFBTS
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
			If (winProps.iPType = 24) OrElse (winProps.iPType = 25) Then
			sValue = "R---WFBTS"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (66327, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "R---WFBTS") 
			End If

			Return rc
		End Function

		''' <summary>
		''' Builds "HA___", then either a frame colour lookup from table 382 or the letter "W", then
		''' "VIC" and the output of the custom function GETCURRENTAINST719. The custom condition
		''' AcI719Cs decides the middle part. When it is false, the result is "HA___" plus the
		''' lookup value plus "VIC" plus the custom value; when it is true, the result is
		''' "HA___WVIC" plus the custom value.
		''' </summary>
		Private Function GetWindowPartIDValue_Case383(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
			Dim oGA As AGrilleApp
			Dim oLookupAttributes As BOMLookupRoutineAttributes
			Dim oRule As BOMRule
			Dim oWin As AWindow = SourceWindow
			Dim oWrapping As MIREVELWrapping = Nothing
			Dim rc As String = String.Empty
			oWrapping = oWin.ParentWrapping
			oGA = oWin.Grilleapp
			oRule = New BOMRule
			oRule.Window = oWin
			oRule.Wrapping = oWrapping
			oRule.GrilleApp = oGA
			Dim winProps As WindowInfo_WNPC383 
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
			Dim sLookupValue As String
			Dim sLookupRC As String = String.Empty
			sLookupValue = ""
			winProps = New WindowInfo_WNPC383(oWin)
			' A single attributes object for this window and assembly feeds both the custom
			' condition and the custom value function.
			oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (True) Then
			sValue = "HA___"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (61637, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "HA___") 
		End If
		oRule.SetMainProperties(61640,0,0,383,0,0)

		' The custom condition is evaluated lazily and cached on winProps. Clearing the not-set
		' flag stops the condition from being computed again for this snapshot.
		If (winProps.CFNotSet_AcI719Cs) Then
			winProps.CF_AcI719Cs = CustomCondition("AcI719Cs", New CustomBOMValueConditionParam(oLookupAttributes))
			winProps.CFNotSet_AcI719Cs = False
		End If
		If (Not winProps.CF_AcI719Cs) Then
			' Table 335/382 is set only on this branch, so the lookup context exists only when the
			' colour lookup is actually made.
			oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
	sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.One, "Color / Finish","Frame Options Color"))

		sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "382")

		rc &= sValue		
		AddHistoryLogEntryLookupTableRule (61640, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "Frame PVC Color Code (EntranceDoor)") 
		End If

		' The block above has already cleared the flag, so this branch reuses the cached result.
		' The lookup branch and the "W" branch test opposite values of it, so exactly one of them
		' appends.
		If (winProps.CFNotSet_AcI719Cs) Then
			winProps.CF_AcI719Cs = CustomCondition("AcI719Cs", New CustomBOMValueConditionParam(oLookupAttributes))
			winProps.CFNotSet_AcI719Cs = False
		End If
		If (winProps.CF_AcI719Cs) Then
			sValue = "W"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (64319, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "W") 
		End If
		If (True) Then
			sValue = "VIC"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (62905, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "VIC") 
	' The custom function's result is appended as-is, and it is logged as a custom-function rule
	' under ID 62897.
	sValue = CustomBOMValue("GETCURRENTAINST719", New CustomBOMValueParam(oLookupAttributes))

			rc &= sValue		
			AddHistoryLogEntryCustomFunctionRule (62897, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "GETCURRENTAINST719") 
		End If
			Return rc
		End Function

		''' <summary>
		''' Follows the same layout as Case383, but uses condition AcI720Cs, custom function
		''' GETCURRENTAINST720 and rule IDs 61638, 61641, 64320, 62906 and 62900. An edit to one
		''' case's logic needs the matching edit here to keep the two consistent.
		''' </summary>
		Private Function GetWindowPartIDValue_Case384(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
			Dim oGA As AGrilleApp
			Dim oLookupAttributes As BOMLookupRoutineAttributes
			Dim oRule As BOMRule
			Dim oWin As AWindow = SourceWindow
			Dim oWrapping As MIREVELWrapping = Nothing
			Dim rc As String = String.Empty
			oWrapping = oWin.ParentWrapping
			oGA = oWin.Grilleapp
			oRule = New BOMRule
			oRule.Window = oWin
			oRule.Wrapping = oWrapping
			oRule.GrilleApp = oGA
			Dim winProps As WindowInfo_WNPC384 
			Dim sValue As String = String.Empty
			Dim sNonCSValue As String = String.Empty
			Dim sLookupValue As String
			Dim sLookupRC As String = String.Empty
			sLookupValue = ""
			winProps = New WindowInfo_WNPC384(oWin)
			oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (True) Then
			sValue = "HA___"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (61638, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "HA___") 
		End If
		oRule.SetMainProperties(61641,0,0,384,0,0)

		' The condition is computed on first use and cached on winProps, so both branches below
		' decide on the same value.
		If (winProps.CFNotSet_AcI720Cs) Then
			winProps.CF_AcI720Cs = CustomCondition("AcI720Cs", New CustomBOMValueConditionParam(oLookupAttributes))
			winProps.CFNotSet_AcI720Cs = False
		End If
		If (Not winProps.CF_AcI720Cs) Then
			oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
	sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.One, "Color / Finish","Frame Options Color"))

		sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "382")

		rc &= sValue		
		AddHistoryLogEntryLookupTableRule (61641, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "Frame PVC Color Code (EntranceDoor)") 
		End If

		If (winProps.CFNotSet_AcI720Cs) Then
			winProps.CF_AcI720Cs = CustomCondition("AcI720Cs", New CustomBOMValueConditionParam(oLookupAttributes))
			winProps.CFNotSet_AcI720Cs = False
		End If
		If (winProps.CF_AcI720Cs) Then
			sValue = "W"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (64320, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "W") 
		End If
		If (True) Then
			sValue = "VIC"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (62906, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "VIC") 
	sValue = CustomBOMValue("GETCURRENTAINST720", New CustomBOMValueParam(oLookupAttributes))

			rc &= sValue		
			AddHistoryLogEntryCustomFunctionRule (62900, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "GETCURRENTAINST720") 
		End If
			Return rc
		End Function

		''' <summary>
		''' Has the same shape as Case387: "HA___", then the weatherstrip colour lookup from table
		''' 381, then "POLYFLEX-1C". Its history is logged under rule IDs 62429, 62430 and 62431.
		''' </summary>
		Private Function GetWindowPartIDValue_Case386(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
			' Window only
				Dim oGA As AGrilleApp
				Dim oRule As BOMRule
				Dim oWin As AWindow = SourceWindow
				Dim oWrapping As MIREVELWrapping = Nothing
				Dim sValue As String
				Dim sNonCSValue As String
				Dim winProps As WindowInfo_WNPC386

				Dim rc As String = String.Empty 
				sValue = String.Empty
				sNonCSValue = String.Empty
				oWrapping = oWin.ParentWrapping
				oGA = oWin.Grilleapp
				oRule = New BOMRule()
				oRule.Window = oWin
				oRule.Wrapping = oWrapping
				oRule.GrilleApp = oGA
				Dim sLookupValue As String
				Dim sLookupRC As String = String.Empty
				sLookupValue = ""
				winProps = New WindowInfo_WNPC386(oWin)
		If (True) Then
			sValue = "HA___"

			rc = sValue		
			AddHistoryLogEntryStandardValueRule (62429, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.Part, "HA___") 
		' Both properties are set before the answer is read, so the lookup runs under rule 62430
		' and table 334/381.
		oRule.SetMainProperties(62430,0,0,386,0,0)
		oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
		sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.One, "Frame","Weatherstrip Color"))

		sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "381")

		rc &= sValue		
		AddHistoryLogEntryLookupTableRule (62430, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "Frame WeatherStrip Color Code") 
			sValue = "POLYFLEX-1C"

			rc &= sValue		
			AddHistoryLogEntryStandardValueRule (62431, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DoNotInsert, BomHistoryTargets.Part, "POLYFLEX-1C") 
		End If
			Return rc
		End Function

End Class
