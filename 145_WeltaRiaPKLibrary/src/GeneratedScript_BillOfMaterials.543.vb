' Computes a bill-of-materials part value for window product case 390 by running a tree of rule
' functions. Each function takes the current value string rc and returns it unchanged, replaced by
' a constant (Setting) or increased by a constant (Arithmetic). Parent functions test the series,
' assembly, product type or question answers read through CSRuleVariableValue, then call their
' children in a fixed order. A later child therefore sees, and can override, what an earlier one
' produced. Each applied rule records its result with AddHistoryLogEntryStandardValueRule, and one
' custom condition is computed lazily and kept on winProps between calls.
Option Strict Off
Option Explicit On


Imports WeltaRia.DatabaseAccessLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generation Methods BO rules"

	''' <summary>
	''' Entry gate for the jamb-width rules: only series IDs 5, 4, 2, 6 and 19 reach R75873, and for
	''' any other series rc comes back exactly as passed in.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75872(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

		If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 19) Then
            ' Children receive rc by value and return the new value, so this assignment is what
            ' carries any change back up the chain; dropping it would silently discard the child's
            ' result.
            rc = GetWindowPartValue_Case390_R75873(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

		Return rc

	End Function
	''' <summary>
	''' Chooses between two adders by the jamb width answer. Both tests compare the same answer
	''' against different strings, so at most one child runs for a given answer. An answer matching
	''' none of the four strings leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75873(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

	' oRule is updated with the number of the child rule about to be tested before its answers are
	' read through CSRuleVariableValue.
	oRule.SetMainProperties(75874, 0, 0, 0, 0, 0)
	' OrElse stops at the first matching width, so the answer may be read once, twice or three
	' times. The doubled quote in each literal is an inch mark inside the string, so the first
	' value compared is 5 3/8 followed by a single quote character.
	If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") Then
		rc = GetWindowPartValue_Case390_R75874(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
oRule.SetMainProperties(75878, 0, 0, 0, 0, 0)
	If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
		rc = GetWindowPartValue_Case390_R75878(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
	Return rc
	End Function
	''' <summary>
	''' Adds a product-type dependent amount to a numeric rc: 600 for PK24 and 1200 for PK25. Other
	''' product types pass rc through with no log entry. For example, rc "150" with PK24 becomes
	''' 750.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75874(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		Dim sScratch As String = String.Empty
Dim sValue As Single = 0.0
Dim sModifyValue As Single = 0.0

	If (winProps.iPType = ProductTypes.PK24) Then
		toEval = "600"

    ' The addition happens only when rc already parses as a number. A non-numeric, non-empty rc is
    ' left untouched. An empty rc is replaced by the m_sError text carrying the rule id and "add
    ' to", so the failure shows in the value itself.
    If FormatAsSingle(rc, sValue) Then
        If FormatAsSingle(toEval, sModifyValue) Then
            sValue += sModifyValue
            rc = SingleToString(sValue)
        Else
            rc = toEval
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "75871", "add to")
    End If
' Logged whether or not the addition happened, so the history shows the resulting rc (a sum, an
' error text or the unchanged value) next to the constant 600.
AddHistoryLogEntryStandardValueRule(75871, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Arithmetic, BomHistoryTargets.Part, "600")
	End If

	' A separate test on the same iPType rather than an ElseIf, so it would still run after the
	' PK24 block had changed rc if both members matched.
	If (winProps.iPType = ProductTypes.PK25) Then
		toEval = "1200"

    If FormatAsSingle(rc, sValue) Then
        If FormatAsSingle(toEval, sModifyValue) Then
            sValue += sModifyValue
            rc = SingleToString(sValue)
        Else
            rc = toEval
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "75876", "add to")
    End If
AddHistoryLogEntryStandardValueRule(75876, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Arithmetic, BomHistoryTargets.Part, "1200")
	End If

	Return rc

	End Function
	''' <summary>
	''' Same add-or-flag logic as R75874, applied to the Other (Jamb Extension Included) answer with
	''' larger amounts: 900 for PK24 and 1800 for PK25. For example, rc "150" with PK25 gives 1950.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75878(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		Dim sScratch As String = String.Empty
Dim sValue As Single = 0.0
Dim sModifyValue As Single = 0.0

	If (winProps.iPType = ProductTypes.PK24) Then
		toEval = "900"

    If FormatAsSingle(rc, sValue) Then
        If FormatAsSingle(toEval, sModifyValue) Then
            sValue += sModifyValue
            rc = SingleToString(sValue)
        Else
            rc = toEval
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "75877", "add to")
    End If
AddHistoryLogEntryStandardValueRule(75877, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Arithmetic, BomHistoryTargets.Part, "900")
	End If

	' As in R75874, the PK25 amount is double the PK24 amount.
	If (winProps.iPType = ProductTypes.PK25) Then
		toEval = "1800"

    If FormatAsSingle(rc, sValue) Then
        If FormatAsSingle(toEval, sModifyValue) Then
            sValue += sModifyValue
            rc = SingleToString(sValue)
        Else
            rc = toEval
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "75879", "add to")
    End If
AddHistoryLogEntryStandardValueRule(75879, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Arithmetic, BomHistoryTargets.Part, "1800")
	End If

	Return rc

	End Function
	''' <summary>
	''' Picks a fixed value by glazing method. Any of the four door or sidelite glass-family pairs
	''' with Double Sealed Unit leads to R70401, and the same pairs with Triple Sealed Unit lead to
	''' R70402. The two tests are not exclusive, since the door and the sidelite answers can differ.
	''' When both match, R70402 runs second and its value wins for the assemblies it covers.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R70354(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

	oRule.SetMainProperties(70401, 0, 0, 0, 0, 0)
	' Each bracket pairs a glass family (Standard Complete Line or Standard Quick Ship) with the
	' glazing method of the same panel. AndAlso skips reading the method answer when the family
	' does not match.
	If ((CSRuleVariableValue(oRule, New RuleVariable("QV28_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV28_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Frame, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV29_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Frame, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV31_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV31_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Double Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV31_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV31_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Double Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV28_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV28_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Frame, "Door Panel", "Door Glass Family")) = "Standard Quick Ship" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV29_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Frame, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit")) Then
		rc = GetWindowPartValue_Case390_R70401(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
oRule.SetMainProperties(70402, 0, 0, 0, 0, 0)
	If ((CSRuleVariableValue(oRule, New RuleVariable("QV28_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV28_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Frame, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV29_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Frame, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV31_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV31_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV31_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV31_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Frame, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV28_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV28_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Frame, "Door Panel", "Door Glass Family")) = "Standard Quick Ship" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV29_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Frame, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit")) Then
		rc = GetWindowPartValue_Case390_R70402(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
	Return rc
	End Function
	''' <summary>
	''' Setting rule: for the listed assembly IDs, rc is replaced by 210 whatever it held before,
	''' and the change is logged under rule 80704. Other assemblies keep rc as passed in.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R70401(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		

	' A plain chain of OrElse equality tests; the order only affects how soon a match stops the
	' scan, not the outcome.
	If (AssemblyID = 167 OrElse AssemblyID = 73 OrElse AssemblyID = 18 OrElse AssemblyID = 235 OrElse AssemblyID = 236 OrElse AssemblyID = 237 OrElse AssemblyID = 238 OrElse AssemblyID = 36 OrElse AssemblyID = 239 OrElse AssemblyID = 240 OrElse AssemblyID = 241 OrElse AssemblyID = 242 OrElse AssemblyID = 37 OrElse AssemblyID = 243 OrElse AssemblyID = 244 OrElse AssemblyID = 245 OrElse AssemblyID = 246 OrElse AssemblyID = 38 OrElse AssemblyID = 247 OrElse AssemblyID = 248 OrElse AssemblyID = 249 OrElse AssemblyID = 250 OrElse AssemblyID = 61 OrElse AssemblyID = 251 OrElse AssemblyID = 252 OrElse AssemblyID = 253 OrElse AssemblyID = 254 OrElse AssemblyID = 275 OrElse AssemblyID = 276 OrElse AssemblyID = 277 OrElse AssemblyID = 278 OrElse AssemblyID = 279 OrElse AssemblyID = 255 OrElse AssemblyID = 256 OrElse AssemblyID = 257 OrElse AssemblyID = 258 OrElse AssemblyID = 264 OrElse AssemblyID = 260 OrElse AssemblyID = 261 OrElse AssemblyID = 262 OrElse AssemblyID = 263 OrElse AssemblyID = 269 OrElse AssemblyID = 265 OrElse AssemblyID = 266 OrElse AssemblyID = 267 OrElse AssemblyID = 268 OrElse AssemblyID = 274 OrElse AssemblyID = 270 OrElse AssemblyID = 271 OrElse AssemblyID = 272 OrElse AssemblyID = 273 OrElse AssemblyID = 259) Then
		toEval = "210"
rc = toEval
AddHistoryLogEntryStandardValueRule(80704, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting, BomHistoryTargets.Part, "210")
	End If

	Return rc

	End Function
	''' <summary>
	''' Sets 600 for a shorter list of assemblies, the first 27 IDs of R70401's list, logged under
	''' rule 70400. Worked case: door double sealed, sidelite triple sealed, assembly 240. R70401
	''' sets 210, then this sets 600. With assembly 275 only R70401's list matches, so the result
	''' stays 210.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R70402(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		

	If (AssemblyID = 167 OrElse AssemblyID = 73 OrElse AssemblyID = 18 OrElse AssemblyID = 235 OrElse AssemblyID = 236 OrElse AssemblyID = 237 OrElse AssemblyID = 238 OrElse AssemblyID = 36 OrElse AssemblyID = 239 OrElse AssemblyID = 240 OrElse AssemblyID = 241 OrElse AssemblyID = 242 OrElse AssemblyID = 37 OrElse AssemblyID = 243 OrElse AssemblyID = 244 OrElse AssemblyID = 245 OrElse AssemblyID = 246 OrElse AssemblyID = 38 OrElse AssemblyID = 247 OrElse AssemblyID = 248 OrElse AssemblyID = 249 OrElse AssemblyID = 250 OrElse AssemblyID = 61 OrElse AssemblyID = 251 OrElse AssemblyID = 252 OrElse AssemblyID = 253 OrElse AssemblyID = 254) Then
		toEval = "600"
rc = toEval
AddHistoryLogEntryStandardValueRule(70400, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting, BomHistoryTargets.Part, "600")
	End If

	Return rc

	End Function
	''' <summary>
	''' Only assembly 13 goes on to R80716; for every other assembly rc is returned unchanged.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80715(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

	If (AssemblyID = 13) Then
		rc = GetWindowPartValue_Case390_R80716(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If

	Return rc

	End Function
	''' <summary>
	''' Resets rc to 0 first, so the value built here does not depend on what earlier rules
	''' produced. It then adds 240 through R80718 when the custom condition AcI45C1p holds.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80716(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		

	' If (True) makes the reset unconditional; it is logged as a Setting under rule 80712.
	If (True) Then
		toEval = "0"
rc = toEval
AddHistoryLogEntryStandardValueRule(80712, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting, BomHistoryTargets.Part, "0")
	End If
		' Lazy cache on winProps. CustomCondition is evaluated only while CFNotSet_AcI45C1p is
		' true, and then the flag is cleared. Later calls with the same winProps reuse CF_AcI45C1p
		' instead of evaluating it again.
		If winProps.CFNotSet_AcI45C1p Then
			winProps.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI45C1p = False
		End If
		' Reads the cached result, so R80718 runs only for windows where AcI45C1p held when it was
		' first computed.
		If winProps.CF_AcI45C1p Then
		rc = GetWindowPartValue_Case390_R80718(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If

	Return rc

	End Function
	''' <summary>
	''' Adds 240 to rc unless the overall frame width is exactly 33.375, 35.375 or 37.375 and the
	''' frame color is also White (#141). When reached from R80716, rc is "0" here, so the result is
	''' 240 or stays 0.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80718(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim toEval As String = String.Empty
		Dim sScratch As String = String.Empty
Dim sValue As Single = 0.0
Dim sModifyValue As Single = 0.0

	oRule.SetMainProperties(80717, 0, 0, 390, 0, 0)
	' AndAlso binds tighter than OrElse, so this reads (width is none of the three) OrElse (color
	' is not White). Worked: width 35.375 with White gives false and no addition. Width 35.375
	' with another color, or width 36 with White, gives true. The three widths are exact binary
	' fractions, so the Single equality tests match when the stored width is exactly one of them.
	If (wsProps.DV33_OverallFrameWidthValue <> 33.375F AndAlso wsProps.DV33_OverallFrameWidthValue <> 35.375F AndAlso wsProps.DV33_OverallFrameWidthValue <> 37.375F OrElse CSRuleVariableValue(oRule, New RuleVariable("QV35_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV35_ColorFinish_FrameOptionsColorAnswer, RuleSections.Frame, "Color / Finish", "Frame Options Color")) <> "White (#141)") Then
		toEval = "240"

    ' Same add-or-flag pattern as the jamb rules: a numeric rc gets 240 added, an empty rc becomes
    ' the m_sError text for rule 80717, and any other text is left as is.
    If FormatAsSingle(rc, sValue) Then
        If FormatAsSingle(toEval, sModifyValue) Then
            sValue += sModifyValue
            rc = SingleToString(sValue)
        Else
            rc = toEval
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "80717", "add to")
    End If
AddHistoryLogEntryStandardValueRule(80717, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Arithmetic, BomHistoryTargets.Part, "240")
	End If

	Return rc

	End Function
	''' <summary>
	''' Splits on whether the brickmould or nail fin answer mentions wood. The two conditions are
	''' exact complements, so for a given answer exactly one of R69421 and R69426 runs.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R69417(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

	oRule.SetMainProperties(69421, 0, 0, 0, 0, 0)
	' IsNullOrEmpty is tested first so IndexOf is never called on a missing answer, and a missing
	' or empty answer counts as not wood. The search is case-insensitive and matches anywhere in
	' the text, so "Wood Brickmould" and "softwood" both count as wood.
	If (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).IndexOf("wood", System.StringComparison.InvariantCultureIgnoreCase) < 0) Then
		rc = GetWindowPartValue_Case390_R69421(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
oRule.SetMainProperties(69426, 0, 0, 0, 0, 0)
	' Mirror of the previous test by De Morgan's law: the answer is non-empty and contains wood.
	If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).IndexOf("wood", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
		rc = GetWindowPartValue_Case390_R69426(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
	End If
	Return rc
	End Function

#End Region

End Class
