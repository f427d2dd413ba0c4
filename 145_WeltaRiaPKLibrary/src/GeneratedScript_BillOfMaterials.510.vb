' Builds part ID text for a case-48 window by reading questionnaire answers from a
' WindowInfo_WNPC48 and joining short codes into a string. Each method takes that string in as rc
' and hands it back. GetWindowPartIDValue_Case48_R85013 starts the value with "LH__" and picks an
' exterior (R85015) or interior (R85018) color branch from the slider screen color answer. It then
' ends the value with "#BSC". The branch methods dispatch on the Paint answer to methods that
' append "BR", "BK", "W" or a lookup-table code. One BOMRule is passed down the whole chain and
' re-pointed with SetMainProperties before each test, and every append is followed by a history
' log entry that records the rule number and the value so far.
Imports WeltaRiaUtility


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


#Region "Case 48"
	''' <summary>
	''' Appends the exterior aluminum color code to rc and returns the longer string. Because rc is
	''' a String passed ByVal, callers must store the result. The three tests cover one answer: the
	''' two brown labels give "BR", the two black labels give "BK", and any other answer goes to
	''' lookup table 487. When the answer reads the same on each call, exactly one branch fires. For
	''' example, rc "X" with "Black (A23)" becomes "XBK".
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85111(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty
		Dim result As String = ""

		'#IF SLIDER ALUMINUM EXTERIOR COLOR CODE SIMPLIFIED
		oRule.SetMainProperties(85156, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [String Output] [Case 48]
		' oRule was re-pointed to rule 85156 just above and is passed into each read, so the
		' answer is read with that rule set. The same answer is fetched once per accepted brown
		' label.
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")) Then
			returnValue = "BR"
			rc &= returnValue
			' The log receives rc after the append, so the entry shows the whole value built so
			' far rather than just "BR". The code alone is passed as the last argument.
			Me.AddHistoryLogEntryStandardValueRule(85156, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BR")
		End If
		oRule.SetMainProperties(85138, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [String Output] [Case 48]
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")) Then
			returnValue = "BK"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85138, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BK")
		End If
		oRule.SetMainProperties(85008, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [Lookup Table] [Case 48]
		' Fallback branch: it is true only when the answer matches none of the four labels handled
		' above, so it never adds a second code on top of "BR" or "BK".
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Black (A23)") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (A19)") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)") _
					Then
			' Sets the lookup table on oRule before the answer is read again. The "487" passed to
			' LookupAttribute below matches the second value given here, so the two have to be
			' kept in step.
			oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified") '[Slider Aluminum Exterior Color Code Simplified] Where [Lookup Table] [Case 48]
			' The answer is read again in the Int_ShortText section instead of Text. That value,
			' not the display label tested above, is the key handed to the lookup.
			result = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Int_ShortText, "Base Color", "Exterior Aluminum Base Color"))
			' Whatever the lookup returns is appended as is. An empty result adds nothing to rc,
			' but the history entry below is still written.
			returnValue = Me.DataAccess.LookupAttribute(result, String.Empty, String.Empty, "487")
			rc &= returnValue
			' Lookup branches log through the lookup-table variant and pass the table's name
			' instead of the code.
			Me.AddHistoryLogEntryLookupTableRule(85008, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "Slider Aluminum Exterior Color Code Simplified")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Appends a screen frame color code chosen from two answers, Exterior Color and Paint Color,
	''' each compared with "A-19 gentek commercial brown" and "A-23 gentek black". "BR" is added if
	''' either answer is brown, "BK" if either is black, and "W" only when neither answer is one of
	''' those labels. The first two tests are not exclusive. Exterior "A-19 gentek commercial brown"
	''' with paint "A-23 gentek black" passes both and appends "BRBK", and the "W" test then fails.
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85112(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty

		'#IF EXTERIOR COLOR PAINT IF - SLIDER SCREEN FRAME COLOR SHORT CODE
		oRule.SetMainProperties(85009, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")) Then
			returnValue = "BR"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85009, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BR")
		End If
		oRule.SetMainProperties(85010, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) = "A-23 gentek black")) Then
			returnValue = "BK"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85010, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BK")
		End If
		' Default white branch: all four comparisons must fail, so any brown or black in either
		' answer skips it.
		oRule.SetMainProperties(88318, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") _
					Then
			returnValue = "W"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(88318, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "W")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Builds the whole screen frame part ID from scratch in the form "LH__" + color code(s) +
	''' "#BSC". Trace: screen color "Follow Exterior Panel Color", door not "Half Door (1 Set of
	''' Panel)", Paint "No" and exterior base "Black (K-90421)". The value goes "LH__", then
	''' "LH__BK" through R85015 and R85023, then "LH__BK#BSC".
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85013(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty

		'#IF LEFT HAND SLIDER SCREEN FRAME ASSEMBLY
		If (1 = 1) Then 'constant value answer found
			' The 1 = 1 test is always true, so every call starts the value with "LH__".
			returnValue = "LH__"
			' This is a plain assignment, not &=, so any incoming rc text is replaced. The log
			' entry below uses the Create action, while later appends use Set.
			rc = returnValue
			Me.AddHistoryLogEntryStandardValueRule(85012, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.AttributeData, "LH__")
		End If

		'SLIDER - SCREEN FRAME WIDTH
		oRule.SetMainProperties(85015, 0, 0, 0, 0, 0) '[Slider - Screen Frame Width] Where [Length] [Case 48]
		' Exterior branch, taken only for the exact answer "Follow Exterior Panel Color". The
		' branch method returns the extended string, which replaces rc.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Response, winProps.QV12_Screen_SliderScreenColorAnswer, RuleSections.Text, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") Then
			rc = GetWindowPartIDValue_Case48_R85015(AssemblyID, PartID, rc, oRule, winProps)
		End If
		'SLIDER - SCREEN FRAME WIDTH
		oRule.SetMainProperties(85018, 0, 0, 0, 0, 0) '[Slider - Screen Frame Width] Where [Length] [Case 48]
		' Interior branch. The two tests are separate Ifs, not ElseIf, so an exterior screen color
		' with "Half Door (1 Set of Panel)" runs both branches and gets two color codes before
		' "#BSC". An answer that matches neither leaves "LH__" with no color code.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Response, winProps.QV12_Screen_SliderScreenColorAnswer, RuleSections.Text, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.Response, winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.Text, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") Then
			rc = GetWindowPartIDValue_Case48_R85018(AssemblyID, PartID, rc, oRule, winProps)
		End If

		'#IF CONSTANT DOOR FURRING MOLDING ASSEMBLY
		If (1 = 1) Then 'constant value answer found
			' Also unconditional, so "#BSC" always closes the value after whatever color codes
			' were added.
			returnValue = "#BSC"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85022, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "#BSC")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Chooses how the exterior color code is derived from the Paint answer. "No" or "Interior"
	''' uses the aluminum base color in R85023, while "Exterior" and both "Yes (...)" answers use
	''' the paint color answers in R85025. A Paint answer outside these five leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85015(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String

		'SLIDER ALUMINUM EXT AND INT COLOR CODE
		oRule.SetMainProperties(85023, 0, 0, 0, 0, 0) '[Slider Aluminum Ext and Int Color Code] Where [Loop If] [Case 48]
		' The dispatch rules pass 0 in the fourth position, where the code-output rules in the
		' called methods pass 48.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "No") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Interior") Then
			' The called method gets its own copy of the string reference, so its return value has
			' to be stored back in rc for the appended code to survive.
			rc = GetWindowPartIDValue_Case48_R85023(AssemblyID, PartID, rc, oRule, winProps)
		End If
		'SLIDER ALUMINUM EXT AND INT COLOR CODE
		oRule.SetMainProperties(85025, 0, 0, 0, 0, 0) '[Slider Aluminum Ext and Int Color Code] Where [Loop If] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Exterior") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
			rc = GetWindowPartIDValue_Case48_R85025(AssemblyID, PartID, rc, oRule, winProps)
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Exterior base color variant of R85111 that recognizes only the K-numbered labels: "Black
	''' (K-90421)" gives "BK" and "Commercial Brown (K-7390)" gives "BR". Every other answer goes to
	''' lookup table 487, including "Black (A23)" and "Commercial Brown (A19)", which R85111 maps
	''' directly. Their code therefore comes from the table here.
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85023(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty
		Dim result As String = ""

		'#IF SLIDER ALUMINUM EXTERIOR COLOR CODE SIMPLIFIED
		oRule.SetMainProperties(85157, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") Then
			returnValue = "BK"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85157, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BK")
		End If
		oRule.SetMainProperties(85158, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
			returnValue = "BR"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85158, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BR")
		End If
		oRule.SetMainProperties(85014, 0, 0, 48, 0, 0) '[Slider Aluminum Exterior Color Code Simplified] Where [Lookup Table] [Case 48]
		' This test is the complement of the two above, so exactly one of the three branches
		' appends, given the answer reads the same each time.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)") Then
			oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified") '[Slider Aluminum Exterior Color Code Simplified] Where [Lookup Table] [Case 48]
			' The lookup key is the Int_ShortText form of the answer, as in R85111.
			result = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Int_ShortText, "Base Color", "Exterior Aluminum Base Color"))
			returnValue = Me.DataAccess.LookupAttribute(result, String.Empty, String.Empty, "487")
			rc &= returnValue
			Me.AddHistoryLogEntryLookupTableRule(85014, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "Slider Aluminum Exterior Color Code Simplified")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Same logic as R85112 under rule numbers 85016, 85017 and 88289. Both answers are checked for
	''' brown and black, and matching both appends "BRBK". "W" is added only when neither answer
	''' names either color.
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85025(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty

		'#IF EXTERIOR COLOR PAINT IF - SLIDER SCREEN FRAME COLOR SHORT CODE
		oRule.SetMainProperties(85016, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")) Then
			returnValue = "BR"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85016, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BR")
		End If
		oRule.SetMainProperties(85017, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) = "A-23 gentek black")) Then
			returnValue = "BK"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85017, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BK")
		End If
		' Reached with a true test only when no earlier branch in this method appended, so "W"
		' never follows "BR" or "BK".
		oRule.SetMainProperties(88289, 0, 0, 48, 0, 0) '[Exterior Color Paint If - Slider Screen Frame Color - Short Code] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Response, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Text, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Response, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Text, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") Then
			returnValue = "W"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(88289, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "W")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Chooses how the interior color code is derived. Paint "No" or "Exterior" uses the interior
	''' aluminum base color in R85026, while "Interior" and both "Yes (...)" answers go to R85028.
	''' The split mirrors R85015, with "Interior" and "Exterior" on swapped sides.
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85018(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String

		'SLIDER ALUMINUM INTERIOR COLOR CODE EXTRUSION
		oRule.SetMainProperties(85026, 0, 0, 0, 0, 0) '[Slider Aluminum Interior Color Code Extrusion] Where [Loop If] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "No") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Exterior") Then
			rc = GetWindowPartIDValue_Case48_R85026(AssemblyID, PartID, rc, oRule, winProps)
		End If
		'SLIDER ALUMINUM INTERIOR COLOR CODE EXTRUSION
		oRule.SetMainProperties(85028, 0, 0, 0, 0, 0) '[Slider Aluminum Interior Color Code Extrusion] Where [Loop If] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Interior") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") _
					OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Response, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Text, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
			' R85028 receives and returns rc the same way as the other branch methods, so its
			' result replaces rc.
			rc = GetWindowPartIDValue_Case48_R85028(AssemblyID, PartID, rc, oRule, winProps)
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function

	''' <summary>
	''' Interior counterpart of R85023: it reads Interior Aluminum Base Color, maps "Commercial
	''' Brown (K-7390)" to "BR" and "Black (K-90421)" to "BK", and sends every other answer to a
	''' lookup. For example, "Black (K-90421)" turns "LH__" into "LH__BK".
	''' </summary>
	Private Function GetWindowPartIDValue_Case48_R85026(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String
		Dim returnValue As String = String.Empty
		Dim result As String = ""

		'#IF SLIDER ALUMINUM INTERIOR COLOR CODE EXTRUSION
		oRule.SetMainProperties(85159, 0, 0, 48, 0, 0) '[Slider Aluminum Interior Color Code Extrusion] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
			returnValue = "BR"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85159, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BR")
		End If
		oRule.SetMainProperties(85160, 0, 0, 48, 0, 0) '[Slider Aluminum Interior Color Code Extrusion] Where [String Output] [Case 48]
		If (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") Then
			returnValue = "BK"
			rc &= returnValue
			Me.AddHistoryLogEntryStandardValueRule(85160, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "BK")
		End If
		oRule.SetMainProperties(85019, 0, 0, 48, 0, 0) '[Slider Aluminum Interior Color Code Extrusion] Where [Lookup Table] [Case 48]
		' This test is the complement of the two above, so one branch of the three appends for a
		' consistent answer.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Interior Aluminum Base Color")) <> "Commercial Brown (K-7390)") _
					AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Text, "Base Color", "Interior Aluminum Base Color")) <> "Black (K-90421)") Then
			' Uses a different table pair (389, 453) from the exterior methods. The "453" passed
			' to LookupAttribute below must match the second value here.
			oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified") '[Slider Aluminum Interior Color Code Extrusion] Where [Lookup Table] [Case 48]
			result = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Response, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Int_ShortText, "Base Color", "Interior Aluminum Base Color"))
			' The key is the Int_ShortText form of the interior answer, read just above.
			returnValue = Me.DataAccess.LookupAttribute(result, String.Empty, String.Empty, "453")
			rc &= returnValue
			' The history entry names the interior table rather than the appended code.
			Me.AddHistoryLogEntryLookupTableRule(85019, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.AttributeData, "Slider Aluminum Interior Color Code Simplified")
		End If

		'------------------------------------------------------------------------------

		Return rc
	End Function
#End Region

End Class
