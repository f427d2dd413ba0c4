' Builds bill-of-materials value strings for a single window. Each method wraps the window in a
' BOMRule and in a generated WindowInfo object, then tests questionnaire answers through
' CSRuleVariableValue. Each passing rule either replaces or extends the result with part-number
' text and records the change with a matching AddHistoryLogEntry call. One BomRuleObj is shared
' across all rules in a method, and SetMainProperties is called on it before each rule, so the
' rules must keep their set-then-test-then-log order.
Partial Public Class GeneratedScript_BillOfMaterials
		Inherits NonCS_BillOfMaterials

#Region "	Private Function GetWindowPartIDValue_Case506(...) As String"

	''' <summary>
	''' Builds its result from five color tests, each of which may overwrite the whole value with a
	''' fixed stop part number, and then always appends a latch screw. The color blocks use Replace,
	''' so when several tests pass, the last one wins. For example, a series 1 window with base
	''' color "Slate (A33)" passes the slate test, giving "R600SL". It also passes the final series
	''' 1 test, giving "T600WH", and the method returns "T600WHHSCSCR".
	''' </summary>
	Private Function GetWindowPartIDValue_Case506(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		' Starting empty means that when no color test passes, the method returns only the
		' appended "HSCSCR".
		Dim BOMValue As String = String.Empty

		Dim ParentWindow As AWindow      '// Assign To The SourceWindow.
		Dim ParentWrapping As MIREVELWrapping
		Dim ParentGrilleApp As AGrilleApp
		Dim BomRuleObj As BOMRule = Nothing                     '// Holds A Reference To The Instance Of BOMRule Created By VSA In Prexisting Code.

		ParentWindow = SourceWindow
		ParentWrapping = Nothing
		ParentGrilleApp = Nothing

		'// determine the parent wrapping and windows.
		ParentWrapping = ParentWindow.ParentWrapping
		ParentGrilleApp = ParentWindow.Grilleapp
		' The rule object receives the window, its parent wrapping and its grille app, so every
		' CSRuleVariableValue call below evaluates against this one window's context.
		BomRuleObj = New BOMRule
		BomRuleObj.Window = ParentWindow
		BomRuleObj.Wrapping = ParentWrapping
		BomRuleObj.GrilleApp = ParentGrilleApp
		Dim NewBOMPartNumber As String = String.Empty

		' Built once from the window. Its QV fields supply the answer values passed into every
		' RuleVariable below, together with the section and question text strings.
		Dim wi As WindowInfo_WNPC506 = New WindowInfo_WNPC506(ParentWindow)


		' Each block first points the shared BomRuleObj at its own attribute ID with 506, so the
		' condition evaluated next and the history entry after it refer to the same attribute.
		' Moving a block means moving its SetMainProperties call with it.
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.WindowStopsWhiteBOMItemNumber, Nothing, Nothing, 506, Nothing, Nothing) '(WindowStops)
		' Series 2, 4, 5, 21, 22 and 23 test the base color answer for "White #141". Series 19 and
		' 24 test the exterior aluminum base color answer instead and also accept "Clear
		' Anodized", and series 24 also accepts "White (K-1285)". Any other series never matches.
		' OrElse short-circuits, so later answer lookups run only while the earlier alternatives
		' fail.
		If (wi.iSeriesID = 4 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") OrElse (wi.iSeriesID = 2 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") OrElse (wi.iSeriesID = 19 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "White #141") OrElse (wi.iSeriesID = 19 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Clear Anodized") OrElse (wi.iSeriesID = 5 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") OrElse (wi.iSeriesID = 22 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") OrElse (wi.iSeriesID = 23 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "White #141") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "White (K-1285)") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Clear Anodized") OrElse (wi.iSeriesID = 21 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "White #141") Then
			'add rule for window stops.
			NewBOMPartNumber = "R600WV"
			' Assigning rather than appending discards whatever value earlier blocks produced.
			BOMValue = NewBOMPartNumber
			' The logged action is Replace to mirror the assignment above, and the literal part
			' number is recorded as the rule text.
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.WindowStopsWhiteBOMItemNumber, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "R600WV")
		End If    'NewBOMPartNumber = "R600WV".
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.WindowStopsPackagingType, Nothing, Nothing, 506, Nothing, Nothing) '(WindowStops)
		' In VB, AndAlso binds tighter than OrElse. Each parenthesized series-and-paint test
		' therefore pairs with the exterior color test that follows it to form one alternative.
		' For example, series 4 with paint answer "Exterior" and the A-23 black exterior color
		' matches. Series 5 and 21 are excluded from the paint alternatives and can match only
		' through their "Black (A23)" aluminum base color tests.
		If (wi.iSeriesID = 4 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 2 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 19 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 5 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID <> 21 AndAlso
																										wi.iSeriesID <> 5 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Exterior") AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-23 gentek black" OrElse (wi.iSeriesID <> 21 AndAlso
																										wi.iSeriesID <> 5 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Same)") AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-23 gentek black" OrElse (wi.iSeriesID <> 21 AndAlso
																										wi.iSeriesID <> 5 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Different)") AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-23 gentek black" OrElse (wi.iSeriesID = 4 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 23 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (K-90421)") OrElse (wi.iSeriesID = 21 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Black (A23)") Then
			'add rule for window stops.
			NewBOMPartNumber = "R600BK"
			' This overwrites "R600WV" if the white test also passed.
			BOMValue = NewBOMPartNumber
			' The entry is logged under WindowStopsPackagingType, the attribute set just before
			' this condition.
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.WindowStopsPackagingType, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "R600BK")
		End If    'NewBOMPartNumber = "R600BK".
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.WindowStopsPackagingType1, Nothing, Nothing, 506, Nothing, Nothing) '(WindowStops)
		' The two commercial brown aluminum base color tests carry no series restriction, so any
		' series with either answer matches. The painted alternatives exclude series 5 and 21 and
		' need one of three paint answers together with the A-19 brown exterior color.
		If CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Exterior" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-19 gentek commercial brown") OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-19 gentek commercial brown") OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-19 gentek commercial brown") Then
			'add rule for window stops.
			NewBOMPartNumber = "R600BR"
			' This overwrites any earlier white or black stop number when both tests pass.
			BOMValue = NewBOMPartNumber
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.WindowStopsPackagingType1, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "R600BR")
		End If    'NewBOMPartNumber = "R600BR".
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.WindowStops1BOMItemNumber, Nothing, Nothing, 506, Nothing, Nothing) '(WindowStops)
		' The structure matches the brown block: one unrestricted "Slate (A33)" base color test,
		' plus three painted alternatives that exclude series 5 and 21 and require the A-33 slate
		' exterior color.
		If CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) = "Slate (A33)" OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Exterior" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-33 gentek slate") OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-33 gentek slate") OrElse (wi.iSeriesID <> 5 AndAlso wi.iSeriesID <> 21 AndAlso
																										CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wi.QV5_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish",
																										"Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, wi.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish",
																										"Exterior Color")) = "A-33 gentek slate") Then
			'add rule for window stops.
			NewBOMPartNumber = "R600SL"
			' This replaces any brown, black or white value chosen above.
			BOMValue = NewBOMPartNumber
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.WindowStops1BOMItemNumber, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "R600SL")
		End If    'NewBOMPartNumber = "R600SL".
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.WindowStops2PackagingType, Nothing, Nothing, 506, Nothing, Nothing) '(WindowStops)
		' This passes for series 1 when the aluminum base color answer is anything except
		' "Commercial Brown (A19)", or for any series whose base color answer is "Cream White
		' #137". As the last Replace, it overrides every earlier stop number whenever it passes.
		If (wi.iSeriesID = 1 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wi.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color",
																										"Exterior Aluminum Base Color")) <> "Commercial Brown (A19)") OrElse CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color",
																										"Base Color")) = "Cream White #137" Then
			'add rule for window stops.
			NewBOMPartNumber = "T600WH"    '// Yes, they changed the color code but not the part number.
			' The final stop number is fixed by this point; only appends follow.
			BOMValue = NewBOMPartNumber
			' The entry is logged under WindowStops2PackagingType, matching the SetMainProperties
			' call that preceded the condition.
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.WindowStops2PackagingType, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "T600WH")
		End If    'NewBOMPartNumber = "T600WH".
		' The literal condition is always true, so the screw is appended for every window.
		If 1 = 1 Then
			'add rule for Latch assembly.
			NewBOMPartNumber = "HSCSCR"
			' Concatenation places the screw after whichever stop number survived, or alone when
			' none did.
			BOMValue = BOMValue & NewBOMPartNumber
			' The entry is logged as Append under the latch attribute ID rather than the stop
			' attribute last set on BomRuleObj.
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.MainLockType2BOMItemNumberQuantity, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.BOMValue, "HSCSCR")
		End If    'NewBOMPartNumber = "HSCSCR".  Screw For Latch.
		' The result is at most one stop number followed by "HSCSCR".
		Return BOMValue
	End Function

#End Region

#Region "	Private Function GetWindowPartIDValue_Case488(...) As String"

	''' <summary>
	''' Builds a fly-rail part string by concatenating four pieces in fixed order: the literal
	''' "RH__", a code looked up from the base color, the literal "VBTR", and a code looked up from
	''' the jamb depth. If the base-color lookup returned "AB" and the depth lookup "CD", the string
	''' would be "RH__ABVBTRCD". When the sill test passes, that string is handed to a helper whose
	''' return becomes the result.
	''' </summary>
	Private Function GetWindowPartIDValue_Case488(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim BOMValue As String = String.Empty

		Dim ParentWindow As AWindow      '// Assign To The SourceWindow.
		Dim ParentWrapping As MIREVELWrapping
		Dim ParentGrilleApp As AGrilleApp
		Dim BomRuleObj As BOMRule = Nothing                     '// Holds A Reference To The Instance Of BOMRule Created By VSA In Prexisting Code.

		ParentWindow = SourceWindow
		ParentWrapping = Nothing
		ParentGrilleApp = Nothing

		'// determine the parent wrapping and windows.
		ParentWrapping = ParentWindow.ParentWrapping
		ParentGrilleApp = ParentWindow.Grilleapp
		BomRuleObj = New BOMRule
		BomRuleObj.Window = ParentWindow
		BomRuleObj.Wrapping = ParentWrapping
		BomRuleObj.GrilleApp = ParentGrilleApp
		Dim NewBOMPartNumber As String = String.Empty
		' This variable holds each answer passed to a lookup, first the base color and later the
		' jamb depth.
		Dim strBaseColorAnswer As String = ""

		Dim wi As WindowInfo_WNPC488 = New WindowInfo_WNPC488(ParentWindow)


		' The literal condition is always true, so all four pieces are always built.
		If 1 = 1 Then

			NewBOMPartNumber = "RH__"
			' This is the method's only Replace; everything after it appends to this prefix.
			BOMValue = NewBOMPartNumber
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.FlyRailsBOMPartNumber1, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.BOMValue, "RH__")

			'--------------------------------------------------------------------------------
			'// Use the server chosen base color to get the PVC Base Color Code.
			BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.FlyRailsPVCColorCodeBOMPartNumberQuantity, Nothing, Nothing, 488, Nothing, Nothing) '(Frame)
			' The second number here matches the table key "450" passed to LookupAttribute two
			' lines below; keep the two in step when changing either one.
			BomRuleObj.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			' Reading under RuleSections.LookupTable rather than Window ties the answer to the
			' lookup rule configured above.
			strBaseColorAnswer = CSRuleVariableValue(BomRuleObj, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wi.QV2_BaseColor_BaseColorAnswer, RuleSections.LookupTable, "Base Color", "Base Color"))
			' The answer text is translated to a code, with the two middle keys left empty. The
			' returned string is appended as-is.
			NewBOMPartNumber = DataAccess.LookupAttribute(strBaseColorAnswer, String.Empty, String.Empty, "450")
			BOMValue = BOMValue & NewBOMPartNumber
			AddHistoryLogEntryLookupTableRule(BOMRuleAttributeIDs.FlyRailsPVCColorCodeBOMPartNumberQuantity, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.BOMValue, "Slider PVC Base Color Code")
			'--------------------------------------------------------------------------------

			NewBOMPartNumber = "VBTR"
			' A fixed separator piece sits between the two looked-up codes.
			BOMValue = BOMValue & NewBOMPartNumber
			AddHistoryLogEntryStandardValueRule(BOMRuleAttributeIDs.FlyRailsAssemblyBOMPartNumber, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.BOMValue, "VBTR")

			'--------------------------------------------------------------------------------
			'// Now get the Sill Depth Code.
			BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.FlyRailsAssemblySillDepthCode, Nothing, Nothing, 488, Nothing, Nothing) '(Frame)
			' The second number matches the table key "526" used by the LookupAttribute call
			' below.
			BomRuleObj.SetLookupProperties(432, 526, "Frame Sill Depth Code (Slider)")
			' The variable is reused here to carry the base jamb depth answer.
			strBaseColorAnswer = CSRuleVariableValue(BomRuleObj, New RuleVariable("QV4_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, wi.QV4_Frame_BaseJambDepthAnswer, RuleSections.LookupTable, "Frame", "Base Jamb Depth"))
			NewBOMPartNumber = DataAccess.LookupAttribute(strBaseColorAnswer, String.Empty, String.Empty, "526")
			' The sill depth code becomes the last piece of the built string.
			BOMValue = BOMValue & NewBOMPartNumber
			AddHistoryLogEntryLookupTableRule(BOMRuleAttributeIDs.FlyRailsAssemblySillDepthCode, BOMValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.BOMValue, "Frame Sill Depth Code (Slider)")
			'--------------------------------------------------------------------------------
		End If    'NewBOMPartNumber = "RH__".

		' Unlike the other calls, this passes Nothing where the others pass 488.
		BomRuleObj.SetMainProperties(BOMRuleAttributeIDs.FlyRailsSliderPVCSillBOMItemNumber, Nothing, Nothing, Nothing, Nothing, Nothing) '(Frame)
		' "All PVC Sill" qualifies for any series, while "Aluminum Sill" qualifies only for series
		' 21 through 24. The answer is fetched afresh in each alternative until one matches.
		If CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wi.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame",
																										"Sill Type")) = "All PVC Sill" OrElse (wi.iSeriesID = 21 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wi.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame",
																										"Sill Type")) = "Aluminum Sill") OrElse (wi.iSeriesID = 22 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wi.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame",
																										"Sill Type")) = "Aluminum Sill") OrElse (wi.iSeriesID = 23 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wi.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame",
																										"Sill Type")) = "Aluminum Sill") OrElse (wi.iSeriesID = 24 AndAlso CSRuleVariableValue(BomRuleObj, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wi.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame",
																										"Sill Type")) = "Aluminum Sill") Then

			' The helper receives the four-piece string, the shared rule object and the window
			' info. Its return value replaces BOMValue outright, so the helper decides the final
			' text.
			BOMValue = GetWindowPartIDValue_Case488_R88678(AssemblyID, PartID, BOMValue, BomRuleObj, wi)

		End If    'True.

		' Without a sill match, the four-piece string is returned unchanged.
		Return BOMValue
	End Function

#End Region


End Class
