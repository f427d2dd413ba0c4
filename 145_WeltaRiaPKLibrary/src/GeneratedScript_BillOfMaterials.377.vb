' Builds part-number strings for window bill-of-materials entries, one private function per part
' case (611, 612, 613, 616, 615 and 606). Each function takes the source window plus the assembly
' and part IDs and returns the assembled code. It binds a BOMRule to the window, its parent
' wrapping and grille, then evaluates its rules in a fixed order: the first rule assigns a base
' segment and each later passing rule appends one, so rule order defines the layout of the result.
' Conditions read window answers from a case-specific WindowInfo object, either directly (series
' ID) or through CSRuleVariableValue, and lookup rules fetch a segment from
' DataAccess.LookupAttribute. After a rule applies, the running code is written to the BOM history
' log under that rule's number, and case 606 moves its nested rules into helper functions that
' take the code so far and return the extended code.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "GetWindowPartIDValue Methods"

	#Region "' 611 '"

	''' <summary>
	''' The result is "BA___", then at most one color segment, then "HTSF2". The color rules below
	''' test mutually exclusive answer combinations, so they never stack.
	''' </summary>
	Private Function GetWindowPartIDValue_Case611(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	' oWin is dereferenced here with no check, so SourceWindow must not be Nothing.
	oWrap = oWin.ParentWrapping
	' The wrapping and grille are read only so they can be loaded into oRule; no rule in this
	' function reads them directly.
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	' The rule object carries the window context into every CSRuleVariableValue call below.
	' SetMainProperties gives it the current rule's number as its first argument before that
	' rule's conditions are read.
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Set the Value Holders
	Dim retcode As String = string.Empty
	' Holds the key read for the lookup rule and stays "" unless rule 88115 passes.
	Dim lookupcode As String = ""
	' Get any other models
	Dim winProps_WNPC611 As WindowInfo_WNPC611 = New WindowInfo_WNPC611(oWin)
	' rulePassed is reused for every rule and overwritten before each test, so no rule's outcome
	' carries into the next.
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 88114
	' &&& 1st INPUT 88114 (Standard Value)
	rulePassed = True
	' Rule 88114 is unconditional and uses plain assignment rather than append, so it must stay
	' first: any segment added before it would be discarded.
	If (rulePassed) Then
		retcode = "BA___"
		returncode = retcode
		' The log receives the running code after the segment is applied; the last argument is the
		' segment's own text.
		AddHistoryLogEntryStandardValueRule(88114, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "BA___")
	End If
	' &&& RULE 88115
	' &&& 1st INPUT 88115 (Lookup Table)
	oRule.SetMainProperties(88115, 0, 0, 611, 0, 0)
	' The lookup applies only when the exterior aluminum base color is not "White #141" and paint
	' is "No". The White #141 with no paint case goes to rule 88120 instead, so the two never both
	' fire.
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) <> "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "No"))
	If (rulePassed) Then
	  ' The lookup properties must be on oRule before the next CSRuleVariableValue call, which
	  ' reads the answer with RuleSections.Second and yields the key passed to the lookup.
	  oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
	  lookupcode = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Second, "Base Color","Exterior Aluminum Base Color"))
	  ' The key is looked up under attribute "451", and the returned string is appended unchanged
	  ' after "BA___".
	  retcode = DataAccess.LookupAttribute(lookupcode, String.Empty, String.Empty, "451")
	    returncode += retcode
	  AddHistoryLogEntryLookupTableRule(88115, returncode, AssemblyID, -1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "Slider Aluminum Exterior Color Code")
	End If
	' &&& RULE 88120
	' &&& 1st INPUT 88120 (Standard Value)
	oRule.SetMainProperties(88120, 0, 0, 611, 0, 0)
	' "VW" applies either for White #141 with no paint, or for exterior paint whose color is none
	' of the three handled by rules 88135 to 88137. The second input is tested only when the first
	' fails.
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "No"))
	' &&& 2nd INPUT 88120 (Or)
	If (Not rulePassed) Then
	  rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) <> "A-33 gentek slate"))
	End If
	' Example: base color White #141 with paint "No" gives "BA___" + "VW" + "HTSF2" =
	' "BA___VWHTSF2".
	If (rulePassed) Then
		retcode = "VW"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(88120, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "VW")
	End If
	' &&& RULE 88135
	' &&& 1st INPUT 88135 (Standard Value)
	oRule.SetMainProperties(88135, 0, 0, 611, 0, 0)
	' Rules 88135, 88136 and 88137 each need exterior paint plus one specific exterior color. They
	' therefore exclude each other and the second input of 88120, so at most one of them appends.
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) = "A-19 gentek commercial brown"))
	If (rulePassed) Then
		retcode = "BR"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(88135, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "BR")
	End If
	' &&& RULE 88136
	' &&& 1st INPUT 88136 (Standard Value)
	oRule.SetMainProperties(88136, 0, 0, 611, 0, 0)
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) = "A-23 gentek black"))
	' Example: paint "Exterior" with color "A-23 ..." gives "BA___BKHTSF2".
	If (rulePassed) Then
		retcode = "BK"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(88136, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "BK")
	End If
	' &&& RULE 88137
	' &&& 1st INPUT 88137 (Standard Value)
	oRule.SetMainProperties(88137, 0, 0, 611, 0, 0)
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC611.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.First, "Color / Finish","Exterior Color")) = "A-33 gentek slate"))
	If (rulePassed) Then
		retcode = "SL"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(88137, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "SL")
	End If
	' &&& RULE 88116
	' &&& 1st INPUT 88116 (Standard Value)
	rulePassed = True
	' This trailing segment is unconditional. A paint answer such as "Interior", which matches no
	' color rule, therefore yields "BA___HTSF2".
	If (rulePassed) Then
		retcode = "HTSF2"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(88116, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "HTSF2")
	End If
	Return returncode
	End Function

	#End Region
	#Region "' 612 '"

	''' <summary>
	''' Case 612 has a single unconditional rule, so it returns "BH16WVLBT" for every window. oRule
	''' is bound but no condition reads it.
	''' </summary>
	Private Function GetWindowPartIDValue_Case612(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	oWrap = oWin.ParentWrapping
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Set the Value Holders
	Dim retcode As String = String.Empty
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 88155
	' &&& 1st INPUT 88155 (Standard Value)
	rulePassed = True
	If (rulePassed) Then
		retcode = "BH16WVLBT"
		returncode = retcode
		AddHistoryLogEntryStandardValueRule(88155, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "BH16WVLBT")
	End If
	Return returncode
	End Function

	#End Region
	#Region "' 613 '"

	''' <summary>
	''' The result is "A---GFFGS-" followed by exactly one digit chosen from the jamb width answer.
	''' </summary>
	Private Function GetWindowPartIDValue_Case613(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	oWrap = oWin.ParentWrapping
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Set the Value Holders
	Dim retcode As String = string.Empty
	' Get any other models
	Dim winProps_WNPC613 As WindowInfo_WNPC613 = New WindowInfo_WNPC613(oWin)
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 89071
	' &&& 1st INPUT 89071 (Standard Value)
	rulePassed = True
	If (rulePassed) Then
		retcode = "A---GFFGS-"
		returncode = retcode
		AddHistoryLogEntryStandardValueRule(89071, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "A---GFFGS-")
	End If
	' &&& RULE 89072
	' &&& 1st INPUT 89072 (Standard Value)
	oRule.SetMainProperties(89072, 0, 0, 613, 0, 0)
	' A jamb width of "5 3/8"" or "6 5/8"" appends "5"; for example, a 5 3/8" jamb gives
	' "A---GFFGS-5". The doubled quote inside each literal is a single inch-mark character.
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.LookupList, winProps_WNPC613.QV2_Frame_JambWidthAnswer, RuleSections.First, "Frame","Jamb Width")) = "5 3/8""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.LookupList, winProps_WNPC613.QV2_Frame_JambWidthAnswer, RuleSections.First, "Frame","Jamb Width")) = "6 5/8"""))
	If (rulePassed) Then
		retcode = "5"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(89072, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "5")
	End If
	' &&& RULE 89073
	' &&& 1st INPUT 89073 (Standard Value)
	oRule.SetMainProperties(89073, 0, 0, 613, 0, 0)
	' This is the exact negation of rule 89072, so any other jamb width, including an empty
	' answer, appends "7". Exactly one of the two digits is therefore always added.
	rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.LookupList, winProps_WNPC613.QV2_Frame_JambWidthAnswer, RuleSections.First, "Frame","Jamb Width")) <> "5 3/8""") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.LookupList, winProps_WNPC613.QV2_Frame_JambWidthAnswer, RuleSections.First, "Frame","Jamb Width")) <> "6 5/8"""))
	If (rulePassed) Then
		retcode = "7"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(89073, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "7")
	End If
	Return returncode
	End Function

	#End Region
	#Region "' 616 '"

	''' <summary>
	''' Case 616 builds "AV__", then a color segment, then "CNFC". The color segment is either a
	''' looked-up code or "W", depending on the window's series ID.
	''' </summary>
	Private Function GetWindowPartIDValue_Case616(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	oWrap = oWin.ParentWrapping
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Set the Value Holders
	Dim retcode As String = string.Empty
	Dim lookupcode As String = ""
	' Get any other models
	Dim winProps_WNPC616 As WindowInfo_WNPC616 = New WindowInfo_WNPC616(oWin)
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 90262
	' &&& 1st INPUT 90262 (Standard Value)
	rulePassed = True
	If (rulePassed) Then
		retcode = "AV__"
		returncode = retcode
		AddHistoryLogEntryStandardValueRule(90262, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "AV__")
	End If
	' &&& RULE 90276
	' &&& 1st INPUT 90276 (Lookup Table)
	oRule.SetMainProperties(90276, 0, 0, 616, 0, 0)
	' Series 19 and 24 skip the lookup. This test and rule 90277's are exact complements, so
	' exactly one of the two color segments is appended.
	rulePassed = ((winProps_WNPC616.iSeriesID <> 19) AndAlso (winProps_WNPC616.iSeriesID <> 24))
	If (rulePassed) Then
	  ' The lookup properties are set before the base color is read with RuleSections.Second, and
	  ' that value becomes the key for attribute "450".
	  oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
	  lookupcode = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC616.QV2_BaseColor_BaseColorAnswer, RuleSections.Second, "Base Color","Base Color"))
	  retcode = DataAccess.LookupAttribute(lookupcode, String.Empty, String.Empty, "450")
	    returncode += retcode
	  AddHistoryLogEntryLookupTableRule(90276, returncode, AssemblyID, -1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "Slider PVC Base Color Code")
	End If
	' &&& RULE 90277
	' &&& 1st INPUT 90277 (Standard Value)
	rulePassed = ((winProps_WNPC616.iSeriesID = 19) OrElse (winProps_WNPC616.iSeriesID = 24))
	' Rule 90277 tests iSeriesID directly and never calls SetMainProperties, so oRule still
	' carries rule 90276's settings. Example: series 24 gives "AV__WCNFC".
	If (rulePassed) Then
		retcode = "W"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(90277, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "W")
	End If
	' &&& RULE 90278
	' &&& 1st INPUT 90278 (Standard Value)
	rulePassed = True
	' This closing segment is unconditional and always follows the color segment.
	If (rulePassed) Then
		retcode = "CNFC"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(90278, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "CNFC")
	End If
	Return returncode
	End Function

	#End Region
	#Region "' 615 '"

	''' <summary>
	''' Follows the same rule layout as case 616, using rules 90263 and 90279 to 90281 and a
	''' WindowInfo_WNPC615. Series 19 gives "AV__WCNFC"; any other series gives "AV__", then the
	''' looked-up code, then "CNFC".
	''' </summary>
	Private Function GetWindowPartIDValue_Case615(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	oWrap = oWin.ParentWrapping
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Set the Value Holders
	Dim retcode As String = string.Empty
	Dim lookupcode As String = ""
	' Get any other models
	Dim winProps_WNPC615 As WindowInfo_WNPC615 = New WindowInfo_WNPC615(oWin)
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 90263
	' &&& 1st INPUT 90263 (Standard Value)
	rulePassed = True
	If (rulePassed) Then
		retcode = "AV__"
		returncode = retcode
		AddHistoryLogEntryStandardValueRule(90263, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "AV__")
	End If
	' &&& RULE 90279
	' &&& 1st INPUT 90279 (Lookup Table)
	oRule.SetMainProperties(90279, 0, 0, 615, 0, 0)
	' Series 19 and 24 are excluded here and matched by rule 90280 instead, so exactly one color
	' segment is added.
	rulePassed = ((winProps_WNPC615.iSeriesID <> 19) AndAlso (winProps_WNPC615.iSeriesID <> 24))
	If (rulePassed) Then
	  oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
	  lookupcode = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.LookupList, winProps_WNPC615.QV2_BaseColor_BaseColorAnswer, RuleSections.Second, "Base Color","Base Color"))
	  retcode = DataAccess.LookupAttribute(lookupcode, String.Empty, String.Empty, "450")
	    returncode += retcode
	  AddHistoryLogEntryLookupTableRule(90279, returncode, AssemblyID, -1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "Slider PVC Base Color Code")
	End If
	' &&& RULE 90280
	' &&& 1st INPUT 90280 (Standard Value)
	rulePassed = ((winProps_WNPC615.iSeriesID = 19) OrElse (winProps_WNPC615.iSeriesID = 24))
	If (rulePassed) Then
		retcode = "W"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(90280, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "W")
	End If
	' &&& RULE 90281
	' &&& 1st INPUT 90281 (Standard Value)
	rulePassed = True
	If (rulePassed) Then
		retcode = "CNFC"
		returncode += retcode
		AddHistoryLogEntryStandardValueRule(90281, returncode, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "CNFC")
	End If
	Return returncode
	End Function

	#End Region
	#Region "' 606 '"

	''' <summary>
	''' Case 606 branches on series ID: series 18 goes through the nested rule helpers below, and
	''' every other series gets "UNDEFINED". Each helper receives the code so far and returns the
	''' new code.
	''' </summary>
	Private Function GetWindowPartIDValue_Case606(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
	' Make the return code value empty
	Dim returncode As String = String.Empty
	' Set the Local variables
	Dim oWin As AWindow = SourceWindow
	Dim oWrap As MIREVELWrapping = Nothing
	Dim oGrille As AGrilleApp = Nothing
	oWrap = oWin.ParentWrapping
	oGrille = oWin.Grilleapp
	' Set up the RuleEngine object
	Dim oRule As New BOMRule
	oRule.Window = oWin
	oRule.Wrapping = oWrap
	oRule.GrilleApp = oGrille
	' Get any other models
	Dim winProps_WNPC606 As WindowInfo_WNPC606 = New WindowInfo_WNPC606(oWin)
	Dim rulePassed As Boolean = False
	' Visual Studio Rules
	' &&& RULE 85360
	rulePassed = (winProps_WNPC606.iSeriesID <> 18)
	' --- BEGIN (RC) ---
	If (rulePassed) Then
		' The helper replaces the code with "UNDEFINED". Rule 85358 tests the exact opposite
		' condition, so only one of the two branches runs.
		returncode = GetWindowPartIDValue_Case606_R85360(AssemblyID, PartID, returncode, oRule, winProps_WNPC606)
	End If
	' --- END (RC) ---
	' &&& RULE 85358
	' &&& 1st INPUT 85358 (Standard Value)
	rulePassed = (winProps_WNPC606.iSeriesID = 18)
	' --- BEGIN (RC) ---
	If (rulePassed) Then
		' rc is passed ByVal, so the helper's changes reach returncode only through this
		' assignment.
		returncode = GetWindowPartIDValue_Case606_R85358(AssemblyID, PartID, returncode, oRule, winProps_WNPC606)
	End If
	' --- END (RC) ---
	Return returncode
	End Function

	#Region "Rule GetWindowPartIDValue_Case606_R85360 ('&&& RULE 85360')"

	''' <summary>
	''' Ignores the incoming code and the rule context. It assigns "UNDEFINED" outright, logs it
	''' under rule number 85359 and returns it.
	''' </summary>
	Private Function GetWindowPartIDValue_Case606_R85360(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
		' &&& 1st INPUT 85360 (Standard Value)
		Dim retcode As String = string.Empty
		Dim rulePassed As Boolean = True
		If (rulePassed) Then
			retcode = "UNDEFINED"
			rc = retcode
			AddHistoryLogEntryStandardValueRule(85359, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "UNDEFINED")
		End If
		Return rc
	End Function

	#End Region

	#Region "Rule GetWindowPartIDValue_Case606_R85358 ('&&& RULE 85358')"

	''' <summary>
	''' Builds the series-18 code. "LH___" overwrites whatever came in, the screen-color and door
	''' answers may then extend it through nested helpers, and "SCM" is appended last in every case.
	''' </summary>
	Private Function GetWindowPartIDValue_Case606_R85358(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
		' &&& 1st INPUT 85358 (Standard Value)
		Dim retcode As String = string.Empty
		Dim rulePassed As Boolean = True
		If (rulePassed) Then
			retcode = "LH___"
			rc = retcode
			' Logged with the FixedLength action under rule number 85353, as the starting segment.
			AddHistoryLogEntryStandardValueRule(85353, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.FixedLength, BomHistoryTargets.Screen, "LH___")
		End If
		' &&& RULE 85362
		oRule.SetMainProperties(85362, 0, 0, 0, 0, 0)
		' Rule 85362's helper runs only when the slider screen color answer is "Follow Exterior
		' Panel Color".
		rulePassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_SliderScreenColorAnswer", RuleVariableTypes.LookupList, winProps.QV2_Screen_SliderScreenColorAnswer, RuleSections.First, "Screen","Slider Screen Color ")) = "Follow Exterior Panel Color")
		' --- BEGIN (RC) ---
		If (rulePassed) Then
			rc = GetWindowPartIDValue_Case606_R85362(AssemblyID, PartID, rc, oRule, winProps)
		End If
		' --- END (RC) ---
		' &&& RULE 85371
		oRule.SetMainProperties(85371, 0, 0, 0, 0, 0)
		' Rule 85371 fires for a screen that follows the interior panel color or for a half door.
		' It is independent of rule 85362, so with a half door both helpers can run in turn, the
		' second working on the first's output.
		rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_SliderScreenColorAnswer", RuleVariableTypes.LookupList, winProps.QV2_Screen_SliderScreenColorAnswer, RuleSections.First, "Screen","Slider Screen Color ")) = "Follow Interior Panel Color") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_CompleteDoorAnswer", RuleVariableTypes.LookupList, winProps.QV10_Frame_CompleteDoorAnswer, RuleSections.First, "Frame","Complete Door")) = "Half Door (1 Set of Panel)"))
		' --- BEGIN (RC) ---
		If (rulePassed) Then
			rc = GetWindowPartIDValue_Case606_R85371(AssemblyID, PartID, rc, oRule, winProps)
		End If
		' --- END (RC) ---
		' &&& 1st INPUT 85354 (Standard Value)
		rulePassed = True
		' Example: screen follows the exterior, paint "No", a base color other than the brown and
		' black tested in the rule 85363 helper, and not a half door. That gives "LH___" + "WH" +
		' "SCM" = "LH___WHSCM".
		If (rulePassed) Then
			retcode = "SCM"
			rc += retcode
			AddHistoryLogEntryStandardValueRule(85354, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "SCM")
		End If
		Return rc
	End Function

	#End Region

	#Region "Rule GetWindowPartIDValue_Case606_R85362 ('&&& RULE 85362')"

	''' <summary>
	''' Chooses a color path by the paint answer: "No" or "Interior" go to the base-color helper,
	''' and the three exterior-painted answers go to the rule 85367 helper. Any other paint answer
	''' returns rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case606_R85362(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
		' &&& RULE 85363
		oRule.SetMainProperties(85363, 0, 0, 0, 0, 0)
		Dim rulePassed As Boolean = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Interior"))
		' --- BEGIN (RC) ---
		If (rulePassed) Then
			rc = GetWindowPartIDValue_Case606_R85363(AssemblyID, PartID, rc, oRule, winProps)
		End If
		' --- END (RC) ---
		oRule.SetMainProperties(85367, 0, 0, 0, 0, 0)
		' The three answers tested here share no value with the two tested above, so at most one
		' helper runs per call.
		rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.LookupList, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.First, "Color / Finish","Paint")) = "Yes (Exterior and Interior Different)"))
		' --- BEGIN (RC) ---
		If (rulePassed) Then
			rc = GetWindowPartIDValue_Case606_R85367(AssemblyID, PartID, rc, oRule, winProps)
		End If
		' --- END (RC) ---
		Return rc
	End Function

	#End Region

	#Region "Rule GetWindowPartIDValue_Case606_R85363 ('&&& RULE 85363')"

	''' <summary>
	''' Appends exactly one color suffix from the exterior aluminum base color: "BR" for Commercial
	''' Brown (K-7390), "BK" for Black (K-90421), and "WH" for anything else.
	''' </summary>
	Private Function GetWindowPartIDValue_Case606_R85363(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
		' &&& 1st INPUT 85361 (Standard Value)
		Dim retcode As String = string.Empty
		oRule.SetMainProperties(85361, 0, 0, 606, 0, 0)
		Dim rulePassed As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
		If (rulePassed) Then
			retcode = "BR"
			rc += retcode
			' The history entry records the code built so far, including "LH___" from the caller,
			' not just "BR".
			AddHistoryLogEntryStandardValueRule(85361, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "BR")
		End If
		' &&& 1st INPUT 85364 (Standard Value)
		oRule.SetMainProperties(85364, 0, 0, 606, 0, 0)
		rulePassed = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) = "Black (K-90421)")
		If (rulePassed) Then
			retcode = "BK"
			rc += retcode
			AddHistoryLogEntryStandardValueRule(85364, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "BK")
		End If
		' &&& RULE 85365
		oRule.SetMainProperties(85365, 0, 0, 606, 0, 0)
		' Rule 85365 is the negation of the two tests above taken together, so any other or empty
		' answer yields "WH" and exactly one suffix is appended.
		rulePassed = ((CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LookupList, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.First, "Base Color","Exterior Aluminum Base Color")) <> "Black (K-90421)"))
		If (rulePassed) Then
			retcode = "WH"
			rc += retcode
			AddHistoryLogEntryStandardValueRule(85365, rc, AssemblyID,-1, PartID,-1, BomHistoryActions.LookupTable, BomHistoryTargets.Screen, "WH")
		End If
		' Returned to the rule 85362 helper, which passes it back up to the rule 85358 helper
		' before "SCM" is appended.
		Return rc
	End Function

	#End Region

	#End Region

#End Region

End Class
