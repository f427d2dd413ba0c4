' Builds a window part identifier by appending fixed codes to an incoming string when answers in a
' WindowInfo_WNPC286 object match, for assemblies 170 and 131. The first function evaluates three
' rules in a fixed order. Each rule first calls oRule.SetMainProperties, and when it matches, it
' appends a code to rc and writes a history entry holding the accumulated string. Its third rule
' matches nine reinforced-meeting-sash answers and passes rc to the second function, which applies
' one more rule for assembly 170. Because rc is passed by value, the result reaches the caller
' only as the return value.
Imports System.Xml.XPath

Imports WeltaRia.PKL
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface
Imports WeltaRia.PK40591.PKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns rc with zero or more codes appended. If AssemblyID is neither 170 nor 131, the first
    ''' two rules cannot match. The third rule can still match, but the nested rule it calls
    ''' requires 170, so rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83897(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim prtVal As String = String.Empty
        ' The rule is set before its condition is evaluated, because every CSRuleVariableValue
        ' call in the condition receives oRule and so reads the answer under this rule's settings.
        oRule.SetMainProperties(83896, 0, 0, 286, 0, 0)
        ' Matches assembly 170 with "Thermo Exterior & Interior". It also matches assembly 131
        ' with either "Thermo Exterior & Interior" or "Thermo Exterior Single Interior". For each
        ' assembly, these glazing answers differ from the ones tested by rule 83903.
        If (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse (AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse (AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
            prtVal = "MSTEXL"
            ' Codes are appended, never replaced, so a later matching rule adds to this value
            ' rather than overwriting it.
            rc = String.Concat(rc, prtVal)
            ' The log receives the whole accumulated rc, not only the code just appended, together
            ' with the same rule number passed to SetMainProperties.
            AddHistoryLogEntryStandardValueRule(83896, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Info, BomHistoryTargets.PartID, "MSTEXL")
        End If
        oRule.SetMainProperties(83903, 0, 0, 286, 0, 0)
        ' Assembly 170 matches when glazing is "Single Exterior & Interior" or "Thermo Exterior
        ' Single Interior" and the sash answer is "No Reinforcement" or "Reinforced Meeting Sash".
        ' Assembly 131 matches on "Single Exterior & Interior" alone, with no sash test.
        If (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse (AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
            prtVal = "MSAEXL"
            rc = String.Concat(rc, prtVal)
            AddHistoryLogEntryStandardValueRule(83903, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Info, BomHistoryTargets.PartID, "MSAEXL")
        End If
        ' Unlike the other rules, this one has no assembly test in its condition.
        oRule.SetMainProperties(83914, 0, 0, 0, 0, 0)
        ' Any of the nine listed sash answers sends rc to the nested rule. For assembly 170, none
        ' of these answers can also satisfy rule 83903, which needs one of two other sash answers.
        ' Example: assembly 131, "Single Exterior & Interior", "MSA VR-C3-0" gives rc & "MSAEXL"
        ' here, and the nested rule then adds nothing.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.SingleChoice, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Generic, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4") Then
            ' The nested function returns its own copy, so rc is reassigned to keep anything it
            ' appended.
            rc = GetWindowPartIDValue_Case286_R83914(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Assigning to the function name sets the return value.
        GetWindowPartIDValue_Case286_R83897 = rc
    End Function


    ''' <summary>
    ''' Applies one more rule for assembly 170, reached only when the reinforced-meeting-sash answer
    ''' matched one of the listed values. Example: assembly 170, "Single Exterior &amp; Interior",
    ''' "MSA VR-C6-2" skips rules 83896 and 83903, so rc &amp; "MSAC3L-EXT" is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83914(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim prtVal As String = String.Empty
        oRule.SetMainProperties(83913, 0, 0, 286, 0, 0)
        ' These are the same two glazing answers that rule 83903 accepts for assembly 170, but
        ' here they are paired with the MSA VR sash answers instead.
        If (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Single Exterior & Interior")) OrElse (AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.SingleChoice, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Generic, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
            prtVal = "MSAC3L-EXT"
            rc = String.Concat(rc, prtVal)
            ' As in the first function, the log entry carries the full concatenated rc and the
            ' same rule number that was set on oRule.
            AddHistoryLogEntryStandardValueRule(83913, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Info, BomHistoryTargets.PartID, "MSAC3L-EXT")
        End If
        ' If the condition fails, rc is returned exactly as received.
        GetWindowPartIDValue_Case286_R83914 = rc
    End Function

End Class
