' Builds part-number text for a window bill of materials by running a chain of numbered rules
' against the assembly ID and the glazing-method and meeting-sash answers held in a
' WindowInfo_WNPC285. Each function receives the accumulated string rc. For each rule whose
' condition holds, it appends a fixed part code and records a history entry with the rule number
' and that code. It then returns the extended string so the caller can keep chaining. A single
' BOMRule is shared throughout: before each condition it is relabelled through SetMainProperties
' with the rule number about to be tested, and nested calls relabel it again. Two functions end
' with a gate rule on four sash answers that hands control to a nested function appending an
' interior code.
Imports ZALDETIA.Interface
Imports ZALDETIA.ClassLibrary
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

''' <summary>
''' Runs rules 84161 and 84162, then gate 84163, in that order, so any appended codes come out in
''' that order. Trace for assembly 169, glazing "Single Exterior &amp; Interior", sash "No
''' Reinforcement", rc "": 84161 fails, 84162 appends "MSAEXL", and the gate fails, returning
''' "MSAEXL".
''' </summary>
Private Function GetWindowPartIDValue_Case285_R84160(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

' value holds only the code of the rule that matched last and is read only inside the If blocks.
Dim value As String = String.Empty
' The relabel must come before the condition so that every CSRuleVariableValue call in it receives
' oRule already set to rule 84161.
oRule.SetMainProperties(84161, 0, 0, 285, 0, 0)
' Assembly 169 matches only "Thermo Exterior & Interior", while 130 matches either thermo-exterior
' glazing answer.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSTEXL"
	' The code is appended, not assigned, so text already in rc from the caller or an earlier rule
	' stays in front of it.
	rc &= value
	' The logged rc already includes the new code. For example, rc "AB" is logged as "ABMSTEXL",
	' with value "MSTEXL" passed separately.
	AddHistoryLogEntryStandardValueRule(84161, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
oRule.SetMainProperties(84162, 0, 0, 285, 0, 0)
' For 169 the sash answer must be "No Reinforcement" or "Reinforced Meeting Sash"; for 130,
' "Single Exterior & Interior" matches regardless of sash. Within one assembly, the glazing
' answers tested here do not overlap those of 84161.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
	value = "MSAEXL"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84162, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
' This gate passes 0 where the other rules pass 285 and writes no history entry of its own. It
' only decides whether the nested function runs.
oRule.SetMainProperties(84163, 0, 0, 0, 0, 0)
' Trace for assembly 169, glazing "Single Exterior & Interior", sash "MSA VR-C3-2": 84162 fails
' because the sash is not in its list, this gate passes, and rule 84164 appends "MSAC3L-INT" in
' place of "MSAEXL".
If (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3") Then
	' rc is passed ByVal, so the nested result must be assigned back; otherwise its appended code
	' would be lost.
	rc = GetWindowPartIDValue_Case285_R84163(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
End If
' If no rule matched, rc returns exactly as received.
Return rc
End Function
''' <summary>
''' Reached here only through gate 84163, after oRule has already been relabelled for the gate.
''' </summary>
Private Function GetWindowPartIDValue_Case285_R84163(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

Dim value As String = String.Empty
' Relabelling overwrites the gate's properties, so after return oRule carries rule 84164's
' settings.
oRule.SetMainProperties(84164, 0, 0, 285, 0, 0)
' Only assembly 169 can match. Assembly 130 with a "MSA VR-C3-*" sash therefore gets just "MSAEXL"
' from 84162 and nothing here.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSAC3L-INT"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84164, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
Return rc
End Function
''' <summary>
''' Pairs a right-hand code with the conditions used for the left-hand ones, but it has no sash
''' conditions and no gate.
''' </summary>
Private Function GetWindowPartIDValue_Case285_R84165(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

Dim value As String = String.Empty
oRule.SetMainProperties(84166, 0, 0, 285, 0, 0)
' Same assembly and glazing combinations as rule 84161, appending "MSTEXR" instead of "MSTEXL".
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSTEXR"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84166, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
oRule.SetMainProperties(84167, 0, 0, 285, 0, 0)
' This rule checks glazing only, so assembly 169 with a "MSA VR-C3-*" sash still receives
' "MSAEXR". The left-hand rule 84162 would skip that case.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
	value = "MSAEXR"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84167, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
Return rc
End Function
''' <summary>
''' Rules 84171 and 84173 test assemblies 171 and 132, while 84172 and 84174 test 169 and 130. With
''' a single AssemblyID, at most one of the four can append. Gate 84177 then runs last.
''' </summary>
Private Function GetWindowPartIDValue_Case285_R84170(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

Dim value As String = String.Empty
oRule.SetMainProperties(84171, 0, 0, 285, 0, 0)
' Same glazing pattern as 84166, but keyed to assemblies 171 and 132 instead of 169 and 130.
If ((AssemblyID = 171) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 132) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 132) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSTEXR"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84171, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
oRule.SetMainProperties(84172, 0, 0, 285, 0, 0)
' Same condition as 84161, so assemblies 169 and 130 receive the left-hand thermo code inside this
' right-hand chain.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSTEXL"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84172, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
oRule.SetMainProperties(84173, 0, 0, 285, 0, 0)
' "Thermo Exterior Single Interior" counts as single here only for 171. For 132 it already matched
' 84171 above.
If ((AssemblyID = 171) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) OrElse ((AssemblyID = 171) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) OrElse ((AssemblyID = 132) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
	value = "MSAEXR"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84173, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
oRule.SetMainProperties(84174, 0, 0, 285, 0, 0)
' Identical to 84162, including the sash restriction for 169. A "MSA VR-C3-*" sash on 169 falls
' through to the gate below.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
	value = "MSAEXL"
	rc &= value
	AddHistoryLogEntryStandardValueRule(84174, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
' Gate with 0 in the fourth slot and no history entry of its own, as with 84163.
oRule.SetMainProperties(84177, 0, 0, 0, 0, 0)
' Trace for assembly 171, glazing "Single Exterior & Interior", sash "MSA VR-C3-0", rc "": 84173
' appends "MSAEXR", the gate passes, and 84178 fails on the assembly. The result is "MSAEXR".
If (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.PKVariable, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3") Then
	' Assignment back is required because the nested function returns a new extended string.
	rc = GetWindowPartIDValue_Case285_R84177(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
End If
Return rc
End Function
''' <summary>
''' Matches 84163 except for the rule number logged, so a change to one usually needs the same
''' change to the other.
''' </summary>
Private Function GetWindowPartIDValue_Case285_R84177(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

Dim value As String = String.Empty
oRule.SetMainProperties(84178, 0, 0, 285, 0, 0)
' Only assembly 169 with a single-interior glazing answer matches. Every other assembly reaching
' this gate returns unchanged.
If ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")) OrElse ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.PKVariable, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
	value = "MSAC3L-INT"
	rc &= value
	' Logged under 84178, not the gate number 84177.
	AddHistoryLogEntryStandardValueRule(84178, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DefaultMaterialLookup, BomHistoryTargets.PartNumber, value)
End If
Return rc
End Function
End Class
