' Builds bill-of-materials part ID strings for windows, one region per case number. Each case
' entry method binds a new BOMRule to the window, its parent wrapping and its grille app, and most
' also wrap the window in a case-specific info object that supplies the series ID, the frame width
' and question answers. Conditions then feed helpers that take the running rc string and return
' it: Initialize steps replace it, Append steps add a suffix, and each step is logged to history
' with a rule number. Step order matters, because a later Initialize discards earlier text and
' appends only build on the prefix already set.
Imports ZALDETIA.Framework
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials


#Region "Case 511"
	''' <summary>
	''' Starts from a fixed "R900" that replaces the incoming rc, then may append "WV" and then "CV"
	''' from the color answers, and always ends with "SCP-2". For example, base color "White #141"
	''' with a non-cream exterior color gives "R900WVSCP-2". If no color matches, the result is
	''' "R900SCP-2". Both color suffixes are appended, as "R900WVCVSCP-2", when the base color
	''' matches one group and the exterior aluminum color matches the other.
	''' </summary>
	Private Function GetWindowPartIDValue_Case511_R85253(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC511) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True

		If condTrue Then
			s = "R900"
			rc = s
			' No SetMainProperties call comes before this step because no question is read here.
			' The history entry only records the rule number and the value.
			AddHistoryLogEntryStandardValueRule(85251, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "R900")
		End If

		' The shared oRule is restamped with this rule number and case 511 before the answer
		' lookups, so the lookups are tied to rule 85254.
		oRule.SetMainProperties(85254, 0, 0, 511, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Unknown, "Base Color", "Base Color")) = "White #141"
		' The chained If Not lines act as a short-circuit OR: each later lookup runs only while
		' every earlier comparison has failed.
		If Not condTrue Then condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "White #141"
		If Not condTrue Then condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
		If condTrue Then
			s = "WV"
			rc += s
			AddHistoryLogEntryStandardValueRule(85254, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "WV")
		End If

		oRule.SetMainProperties(85255, 0, 0, 511, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Unknown, "Base Color", "Base Color")) = "Cream White #137"
		If Not condTrue Then condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)"
		If condTrue Then
			s = "CV"
			rc += s
			AddHistoryLogEntryStandardValueRule(85255, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "CV")
		End If

		' condTrue is reset to True so that the "SCP-2" suffix is appended whatever the color
		' tests returned.
		condTrue = True
		If condTrue Then
			s = "SCP-2"
			rc += s
			AddHistoryLogEntryStandardValueRule(85256, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "SCP-2")
		End If

		Return rc
	End Function

#End Region

#Region "Case 512"
	''' <summary>
	''' Case 512 runs up to two passes over rc. Assemblies 214 and 215 first get the R86913 value.
	''' Then exactly one series branch runs, and it can overwrite that value. For example, assembly
	''' 214, series 3 and "Wood Inside" first give "AA-81PRIW2", which R88032 then replaces with
	''' "AA___PRIW2". Series 22 always ends as "A___WDIX2". Assembly 217 with series 3 matches no
	''' inner rule and returns an empty string.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		' This single oRule is shared by every helper below. Helpers that read a question call
		' SetMainProperties on it first, so its rule number always belongs to the rule being
		' evaluated.
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim winProps As New WindowInfo_WNPC512(win)
		Dim condTrue As Boolean
		condTrue = AssemblyID = 214 OrElse AssemblyID = 215
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R86913(AssemblyID, PartID, rc, oRule, winProps)
		End If

		' This test and the one that follows are complements over series 21 to 24, so exactly one
		' of R88714 and R88715 runs.
		If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
			rc = GetWindowPartIDValue_Case512_R88714(AssemblyID, PartID, rc, oRule, winProps)
		End If

		condTrue = winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R88715(AssemblyID, PartID, rc, oRule, winProps)
		End If

		Return rc
	End Function

	''' <summary>
	''' Holds an equal test and a not-equal test on the same interior frame material answer. When
	''' the lookup returns the same value both times, exactly one of the two values replaces rc.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R86913(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty

		oRule.SetMainProperties(86908, 0, 0, 512, 0, 0)
		Dim condTrue As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) = "Wood Inside"
		If condTrue Then
			s = "AA-81PRIW2"
			rc = s
			AddHistoryLogEntryStandardValueRule(86908, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA-81PRIW2")
		End If

		oRule.SetMainProperties(86909, 0, 0, 512, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) <> "Wood Inside"
		If condTrue Then
			s = "AA-81WDIX2"
			rc = s
			AddHistoryLogEntryStandardValueRule(86909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA-81WDIX2")
		End If

		Return rc
	End Function

	''' <summary>
	''' Dispatches on the assembly: 214 and 215 go to R88032, 216 goes to R86915, and any other
	''' assembly returns rc unchanged. Under case 512 that unchanged rc is the R86913 result or an
	''' empty string.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R88714(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim condTrue As Boolean
		condTrue = AssemblyID = 214 OrElse AssemblyID = 215
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R88032(AssemblyID, PartID, rc, oRule, winProps)
		End If

		condTrue = AssemblyID = 216
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R86915(AssemblyID, PartID, rc, oRule, winProps)
		End If

		Return rc
	End Function

	''' <summary>
	''' Has the same two-way test on the interior frame material as R86913. Its result replaces
	''' whatever rc held, so the earlier R86913 value for assemblies 214 and 215 never survives this
	''' path.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R88032(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty

		oRule.SetMainProperties(88033, 0, 0, 512, 0, 0)
		Dim condTrue As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) = "Wood Inside"
		If condTrue Then
			s = "AA___PRIW2"
			rc = s
			AddHistoryLogEntryStandardValueRule(88033, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___PRIW2")
		End If

		oRule.SetMainProperties(88034, 0, 0, 512, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) <> "Wood Inside"
		If condTrue Then
			s = "AA___WDIX2"
			rc = s
			AddHistoryLogEntryStandardValueRule(88034, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___WDIX2")
		End If

		Return rc
	End Function

	''' <summary>
	''' Builds a width prefix and then a material suffix. A width of 94.5 or less gives "AA___" and
	''' a larger width gives "AA-95". After that, "PRIW2" is appended for "Wood Inside" and "WDIX2"
	''' otherwise. For example, width 90 with "Wood Inside" gives "AA___PRIW2", and width 100 with
	''' another material gives "AA-95WDIX2". The prefix steps are Initialize steps, so they must run
	''' before the appends or the suffix would be lost.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R86915(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty

		' 94.5F is a Single literal. The boundary value 94.5 itself takes the "AA___" branch. A
		' NaN width fails both comparisons, which leaves the incoming rc as the prefix.
		Dim condTrue As Boolean = winProps.DV3_FrameWidthValue <= 94.5F
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R86916(AssemblyID, PartID, rc, oRule, winProps)
		End If

		condTrue = winProps.DV3_FrameWidthValue > 94.5F
		If condTrue Then
			rc = GetWindowPartIDValue_Case512_R86919(AssemblyID, PartID, rc, oRule, winProps)
		End If

		' The width helpers never touch oRule, so it is stamped here, just before the first
		' question lookup.
		oRule.SetMainProperties(86917, 0, 0, 512, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) = "Wood Inside"
		If condTrue Then
			s = "PRIW2"
			rc += s
			AddHistoryLogEntryStandardValueRule(86917, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "PRIW2")
		End If

		oRule.SetMainProperties(86918, 0, 0, 512, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) <> "Wood Inside"
		If condTrue Then
			s = "WDIX2"
			rc += s
			AddHistoryLogEntryStandardValueRule(86918, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "WDIX2")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "AA___" unconditionally and logs the step under rule number 86914.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R86916(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "AA___"
			rc = s
			AddHistoryLogEntryStandardValueRule(86914, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "AA-95" unconditionally and logs the step under rule number 88062.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R86919(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "AA-95"
			rc = s
			AddHistoryLogEntryStandardValueRule(88062, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA-95")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "A___WDIX2" for series 21 to 24, ignoring the assembly and any incoming
	''' value.
	''' </summary>
	Private Function GetWindowPartIDValue_Case512_R88715(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC512) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "A___WDIX2"
			rc = s
			AddHistoryLogEntryStandardValueRule(88713, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "A___WDIX2")
		End If

		Return rc
	End Function

#End Region

#Region "Case 513"
	''' <summary>
	''' Case 513 follows the case 512 structure without the first 214/215 pass, and its values end
	''' in 1 instead of 2. For example, assembly 216, series 3, width 94.5 and a non-wood material
	''' give "AA___WDIX1". Series 21 to 24 give "A___WDIX1".
	''' </summary>
	Private Function GetWindowPartIDValue_Case513(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim winProps As New WindowInfo_WNPC513(win)
		' This test and the one at 229 are complements, so exactly one helper sets rc.
		If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
			rc = GetWindowPartIDValue_Case513_R88710(AssemblyID, PartID, rc, oRule, winProps)
		End If

		Dim condTrue As Boolean
		condTrue = winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
		If condTrue Then
			rc = GetWindowPartIDValue_Case513_R88711(AssemblyID, PartID, rc, oRule, winProps)
		End If

		Return rc
	End Function

	''' <summary>
	''' Assemblies 214 and 215 go to R88036 and 216 goes to R86925. Any other assembly outside
	''' series 21 to 24 leaves rc as the empty string it started with.
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R88710(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim condTrue As Boolean
		condTrue = AssemblyID = 214 OrElse AssemblyID = 215
		If condTrue Then
			rc = GetWindowPartIDValue_Case513_R88036(AssemblyID, PartID, rc, oRule, winProps)
		End If

		condTrue = AssemblyID = 216
		If condTrue Then
			rc = GetWindowPartIDValue_Case513_R86925(AssemblyID, PartID, rc, oRule, winProps)
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "AA___PRIW1" for "Wood Inside" and with "AA___WDIX1" otherwise, each
	''' preceded by its own rule stamp.
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R88036(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim s As String = String.Empty

		oRule.SetMainProperties(88037, 0, 0, 513, 0, 0)
		Dim condTrue As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) = "Wood Inside"
		If condTrue Then
			s = "AA___PRIW1"
			rc = s
			AddHistoryLogEntryStandardValueRule(88037, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___PRIW1")
		End If

		oRule.SetMainProperties(88038, 0, 0, 513, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) <> "Wood Inside"
		If condTrue Then
			s = "AA___WDIX1"
			rc = s
			AddHistoryLogEntryStandardValueRule(88038, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___WDIX1")
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets the width prefix the same way as R86915, at 94.5 or less versus above, then appends
	''' "PRIW1" or "WDIX1". Width 95 with "Wood Inside" gives "AA-95PRIW1".
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R86925(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim s As String = String.Empty

		Dim condTrue As Boolean = winProps.DV3_FrameWidthValue <= 94.5F
		If condTrue Then
			rc = GetWindowPartIDValue_Case513_R86926(AssemblyID, PartID, rc, oRule, winProps)
		End If

		condTrue = winProps.DV3_FrameWidthValue > 94.5F
		If condTrue Then
			rc = GetWindowPartIDValue_Case513_R86930(AssemblyID, PartID, rc, oRule, winProps)
		End If

		' The stamp comes after the prefix helpers because those helpers never set oRule.
		oRule.SetMainProperties(86927, 0, 0, 513, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) = "Wood Inside"
		If condTrue Then
			s = "PRIW1"
			rc += s
			AddHistoryLogEntryStandardValueRule(86927, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "PRIW1")
		End If

		oRule.SetMainProperties(86928, 0, 0, 513, 0, 0)
		condTrue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Unknown, "Frame", "Interior Frame Material")) <> "Wood Inside"
		If condTrue Then
			s = "WDIX1"
			rc += s
			AddHistoryLogEntryStandardValueRule(86928, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "WDIX1")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "AA___" unconditionally and logs the step under rule number 86924.
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R86926(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "AA___"
			rc = s
			AddHistoryLogEntryStandardValueRule(86924, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA___")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "AA-95" unconditionally and logs the step under rule number 88020.
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R86930(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "AA-95"
			rc = s
			AddHistoryLogEntryStandardValueRule(88020, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AA-95")
		End If

		Return rc
	End Function

	''' <summary>
	''' Replaces rc with "A___WDIX1" for series 21 to 24 and logs the step under rule number 88709.
	''' </summary>
	Private Function GetWindowPartIDValue_Case513_R88711(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC513) As String
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "A___WDIX1"
			rc = s
			AddHistoryLogEntryStandardValueRule(88709, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "A___WDIX1")
		End If

		Return rc
	End Function

#End Region

#Region "Case 514"
	''' <summary>
	''' Chooses a screw part from the series ID alone. Series 5 and 21 give "SSCREWHSCBP", series 18
	''' gives "LSCREWHSCBP", and every other series gives "TSCREWHSCBP". The three tests do not
	''' overlap, so exactly one of them sets rc and the result is never empty.
	''' </summary>
	Private Function GetWindowPartIDValue_Case514(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim s As String = String.Empty
		Dim winProps As New WindowInfo_WNPC514(win)
		Dim condTrue As Boolean
		condTrue = winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21
		If condTrue Then
			s = "SSCREWHSCBP"
			rc = s
			AddHistoryLogEntryStandardValueRule(84520, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "SSCREWHSCBP")
		End If

		condTrue = winProps.iSeriesID = 18
		If condTrue Then
			s = "LSCREWHSCBP"
			rc = s
			AddHistoryLogEntryStandardValueRule(84521, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "LSCREWHSCBP")
		End If

		' This test is the complement of the two above, so it catches every series not yet
		' handled.
		If winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 21 Then
			s = "TSCREWHSCBP"
			rc = s
			AddHistoryLogEntryStandardValueRule(86340, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "TSCREWHSCBP")
		End If

		Return rc
	End Function

#End Region

#Region "Case 516"
	''' <summary>
	''' Returns the constant "AV__WCBLB" for any window, though the step is still logged.
	''' SourceWindow must not be Nothing, because its members are read immediately.
	''' </summary>
	Private Function GetWindowPartIDValue_Case516(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "AV__WCBLB"
			rc = s
			AddHistoryLogEntryStandardValueRule(69831, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "AV__WCBLB")
		End If

		Return rc
	End Function

#End Region

#Region "Case 517"
	''' <summary>
	''' Returns the constant "R---USKBP" for any window and logs it as rule 69846. As in the other
	''' cases, SourceWindow is dereferenced at once.
	''' </summary>
	Private Function GetWindowPartIDValue_Case517(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim s As String = String.Empty
		Dim condTrue As Boolean = True
		If condTrue Then
			s = "R---USKBP"
			rc = s
			AddHistoryLogEntryStandardValueRule(69846, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "R---USKBP")
		End If

		Return rc
	End Function

#End Region

#Region "Case 507"
	''' <summary>
	''' Builds a one-letter prefix and then always appends "SCREWHSCBP". Series 5 and 21 depend on
	''' the screen handle model: "Renaissance" gives "T" and any other answer gives "S". Series 1,
	''' 2, 4, 19, 22, 23 and 24 always give "T", while series 6 and 18 give "S". For example, series
	''' 18 yields "SSCREWHSCBP". A series in neither list, such as 3, yields only "SCREWHSCBP".
	''' </summary>
	Private Function GetWindowPartIDValue_Case507(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim win As AWindow = SourceWindow
		Dim wr As MIREVELWrapping = Nothing
		Dim gr As AGrilleApp = Nothing
		wr = win.ParentWrapping
		gr = win.Grilleapp
		Dim oRule As New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wr
		oRule.GrilleApp = gr
		Dim rc As String = String.Empty
		Dim s As String = String.Empty
		Dim winProps As New WindowInfo_WNPC507(win)
		Dim condTrue As Boolean

		oRule.SetMainProperties(69559, 0, 0, 507, 0, 0)
		' Because OrElse and AndAlso short-circuit, the screen handle question is looked up only
		' for series 5 or 21.
		condTrue = winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 1 OrElse (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleModelAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenHandleModelAnswer, RuleSections.Unknown, "Screen", "Screen Handle Model")) = "Renaissance") OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 22 OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleModelAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenHandleModelAnswer, RuleSections.Unknown, "Screen", "Screen Handle Model")) = "Renaissance")
		If condTrue Then
			s = "T"
			rc = s
			AddHistoryLogEntryStandardValueRule(69559, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "T")
		End If

		oRule.SetMainProperties(69560, 0, 0, 507, 0, 0)
		' For series 5 and 21 the answer is compared with not-equal here, so each of those windows
		' falls under exactly one of the two prefix rules when the lookup gives the same answer
		' both times.
		condTrue = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleModelAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenHandleModelAnswer, RuleSections.Unknown, "Screen", "Screen Handle Model")) <> "Renaissance") OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenHandleModelAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenHandleModelAnswer, RuleSections.Unknown, "Screen", "Screen Handle Model")) <> "Renaissance") OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 18
		If condTrue Then
			s = "S"
			rc = s
			AddHistoryLogEntryStandardValueRule(69560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.Value, "S")
		End If

		' The append runs unconditionally, after whichever prefix was set or onto the empty string
		' when neither prefix rule matched.
		condTrue = True
		If condTrue Then
			s = "SCREWHSCBP"
			rc += s
			AddHistoryLogEntryStandardValueRule(69561, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "SCREWHSCBP")
		End If

		Return rc
	End Function

#End Region


End Class
