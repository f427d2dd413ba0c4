' Builds window part-ID strings for case 286 by joining fixed codes, a looked-up base color code
' and a custom function value onto a running result. Each routine receives the string so far in rc
' and checks the assembly ID, series ID, base product type or question answers read through
' CSRuleVariableValue. It appends codes where its rules match and returns the longer string, which
' the caller must assign back because rc is passed ByVal. Every append is logged with its rule
' number and the string built so far. R68433 starts a fresh ID and hands off by product type to
' R68439, which branches by assembly; R84142 adds glazing codes and hands off to R84149. A custom
' condition result is kept on winProps behind a not-set flag, so it is evaluated once and then
' reused.
Imports system.math
Imports WeltaRia.DataAccess
Imports WeltaRia.DataObjects
Imports WeltaRia.DataTypes
Imports WeltaRia.SDSData
Imports WeltaRia.TranslationEngine
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	''' <summary>
	''' Appends at most one glazing code from the first four rules, since their assembly and
	''' glazing-method combinations do not overlap. It may then append a reinforcement suffix
	''' through R84149. If nothing matches, rc is returned unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R84142(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim strResult As String = String.Empty
		' Each rule first passes its rule number to oRule so that the answer lookups after it are
		' tied to that rule; every later rule in this file follows the same pattern.
		oRule.SetMainProperties(84143, 0, 0, 286, 0, 0)
		' Assemblies 174 and 172 take "MSTEXR" for thermo glazing on both sides; only 172 also
		' takes it for "Thermo Exterior Single Interior".
		If (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
			strResult = "MSTEXR"
			rc = rc & strResult
			' AppendValue history entries record the whole rc after the append, not just the added
			' code, together with the literal that was added.
			AddHistoryLogEntryStandardValueRule(84143, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "MSTEXR")
		End If
		oRule.SetMainProperties(84144, 0, 0, 286, 0, 0)
		' This is the counterpart of the rule above for assemblies 170 and 131. Only 131 accepts
		' "Thermo Exterior Single Interior" here, so 170 with that glazing falls through to
		' "MSAEXL" instead.
		If (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
			strResult = "MSTEXL"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(84144, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "MSTEXL")
		End If
		oRule.SetMainProperties(84145, 0, 0, 286, 0, 0)
		' For assembly 174 the code applies only when the meeting-sash answer is "No
		' Reinforcement" or "Reinforced Meeting Sash". Example: 174 with "Single Exterior &
		' Interior" and "No Reinforcement" appends "MSAEXR". Assembly 172 needs only the single
		' glazing answer.
		If ((AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
			strResult = "MSAEXR"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(84145, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "MSAEXR")
		End If
		oRule.SetMainProperties(84146, 0, 0, 286, 0, 0)
		' Assembly 170 takes "MSAEXL" for either single or thermo-exterior/single-interior
		' glazing, while 131 takes it only for single glazing.
		If (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
			strResult = "MSAEXL"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(84146, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "MSAEXL")
		End If
		oRule.SetMainProperties(84149, 0, 0, 0, 0, 0)
		' The four "MSA VR-C3-n" answers are outside the two meeting-sash answers that rule 84145
		' accepts. So assembly 174 with one of them skips "MSAEXR" and can get only the suffix
		' added by R84149.
		If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Constant, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Questions, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" Then
			rc = GetWindowPartIDValue_Case286_R84149(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' Adds "MSAC3R-INT" only for assembly 174 with single glazing or
	''' thermo-exterior/single-interior glazing. Example: 174, "Single Exterior &amp; Interior" and
	''' "MSA VR-C3-1" give rc &amp; "MSAC3R-INT". Other assemblies return rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R84149(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim strResult As String = String.Empty
		oRule.SetMainProperties(84150, 0, 0, 286, 0, 0)
		If (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 174 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Constant, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Questions, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
			strResult = "MSAC3R-INT"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(84150, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "MSAC3R-INT")
		End If
		Return rc
	End Function

	''' <summary>
	''' Starts a new part ID rather than extending one. The incoming rc is overwritten with "BV__",
	''' then one color segment is added, then the product-type routines add to it. Example: a
	''' sliding window in series 19 starts as "BV__W" before R68439 runs.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R68433(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim strResult As String = String.Empty
		Dim strTemp As String = ""
		' This block runs on every call. It uses SetValue in its history entry because it replaces
		' rc instead of appending to it.
		If True Then
			strResult = "BV__"
			rc = strResult
			AddHistoryLogEntryStandardValueRule(68432, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Std_Length, "BV__")
		End If
		oRule.SetMainProperties(72560, 0, 0, 286, 0, 0)
		' This condition and the one below are exact complements, so exactly one color segment is
		' appended: a looked-up code outside series 19 and 24, or "W" inside them.
		If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
			' The lookup properties are set on oRule before the answer is read, so both the lookup
			' and the answer are tied to rule 72560.
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			strTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Constant, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Options, "Base Color", "Base Color"))
			' The base color answer is used as the key into lookup table 450. DirectCast throws an
			' InvalidCastException at run time if this object is not a VSAPKLibrary.
			strResult = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(strTemp, String.Empty, String.Empty, "450")
			rc = rc & strResult
			AddHistoryLogEntryLookupTableRule(72560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "Slider PVC Base Color Code")
		End If
		If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
			strResult = "W"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(90143, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "W")
		End If
		' Sliding windows and sliding doors share one routine. Only one of these three branches
		' can match, because each compares iBasePType to a different value.
		If winProps.iBasePType = ProductTypes.SlidingWindow OrElse winProps.iBasePType = ProductTypes.SlidingDoor Then
			rc = GetWindowPartIDValue_Case286_R68439(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If winProps.iBasePType = ProductTypes.SingleHung Then
			rc = GetWindowPartIDValue_Case286_R68440(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If winProps.iBasePType = ProductTypes.DoubleHung Then
			rc = GetWindowPartIDValue_Case286_R68523(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' Adds the sliding-product segments in a fixed order: assembly prefix, series letter "S" or
	''' "H", frame letter "M" or "F", the GETCURRENTAINST804 value, handing letters, and series
	''' 23/24 codes. The last is an optional "-L/S". Example: assembly 132 in series 2 with the
	''' condition true starts with "PWPSM".
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R68439(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim strResult As String = String.Empty
		' Only one assembly branch can run, since each compares AssemblyID to a different number;
		' other assemblies get no prefix here.
		If AssemblyID = 132 Then
			rc = GetWindowPartIDValue_Case286_R72443(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If AssemblyID = 130 Then
			rc = GetWindowPartIDValue_Case286_R68443(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If AssemblyID = 131 Then
			rc = GetWindowPartIDValue_Case286_R68444(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		' These two series tests are complements, so exactly one of "S" or "H" is appended.
		If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
			strResult = "S"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(68452, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "S")
		End If
		If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
			strResult = "H"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(68453, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "H")
		End If
		' The custom condition is evaluated only while the not-set flag is True. The result is
		' stored in winProps and the flag is cleared, so later checks reuse the same value.
		If winProps.CFNotSet_AcI631Cmo Then
			winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI631Cmo = False
		End If
		' "M" and the "F" below depend on the same cached value, so exactly one of them is
		' appended.
		If winProps.CF_AcI631Cmo Then
			strResult = "M"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(68446, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "M")
		End If
		' The flag was already cleared by the guard above, so this block reuses the cached result
		' without calling CustomCondition again.
		If winProps.CFNotSet_AcI631Cmo Then
			winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI631Cmo = False
		End If
		If winProps.CF_AcI631Cmo = False Then
			strResult = "F"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(68447, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "F")
		End If
		If True Then
			' The result of the GETCURRENTAINST804 custom function is appended unconditionally and
			' logged as a custom-function rule.
			strResult = CustomBOMValue("GETCURRENTAINST804", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
			rc = rc & strResult
			AddHistoryLogEntryCustomFunctionRule(68445, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "GETCURRENTAINST804")
		End If
		oRule.SetMainProperties(86368, 0, 0, 286, 0, 0)
		' In Visual Basic, AndAlso binds tighter than OrElse, so each AndAlso chain is a separate
		' alternative. Any sliding door matches regardless of assembly or panel. Assembly 130 in
		' series 2 or 23 needs both a left panel and a "Lift & Slide Handle" lock.
		If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse winProps.iBasePType = ProductTypes.SlidingDoor OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Constant, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Questions, "Hardware", "Lock Type")) = "Lift & Slide Handle" OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Constant, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Questions, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
			strResult = "L"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(86368, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "L")
		End If
		oRule.SetMainProperties(68449, 0, 0, 286, 0, 0)
		' This test does not exclude the "L" rule above. Example: a sliding door on assembly 131
		' with a right operating panel appends "L" and then "R".
		If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" Then
			strResult = "R"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(68449, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "R")
		End If
		' Series 23 and 24 get extra segments from R89862 after the handing letters and before any
		' "-L/S".
		If winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
			rc = GetWindowPartIDValue_Case286_R89862(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		oRule.SetMainProperties(86367, 0, 0, 286, 0, 0)
		' "-L/S" needs assembly 131, a right operating panel, a lift-and-slide handle and a true
		' custom condition. The guard is repeated here so the nested test always has a computed
		' value.
		If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Constant, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Constant, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Questions, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If
			If winProps.CF_AcI631Cmo Then
				strResult = "-L/S"
				rc = rc & strResult
				AddHistoryLogEntryStandardValueRule(86367, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "-L/S")
			End If
		End If
		Return rc
	End Function

	''' <summary>
	''' Supplies the "PWP" prefix that R68439 uses for assembly 132. It always appends and logs the
	''' entry under rule 72442.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R72443(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim strResult As String = String.Empty
		If True Then
			strResult = "PWP"
			rc = rc & strResult
			AddHistoryLogEntryStandardValueRule(72442, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Std_Length, "PWP")
		End If
		Return rc
	End Function

End Class
