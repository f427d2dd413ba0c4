' Builds part-ID strings for window case 285 by appending fixed part codes to an incoming string
' when the glazing-method and reinforced-meeting-sash answers match. There are two entry
' functions, one producing right-hand codes and one producing left-hand codes. Each runs two
' ordered rule checks against a shared BOMRule. Then, for certain sash answers, it hands the
' string to a helper that may append a further code. Before every check the code sets the rule's
' main properties to that rule's number, so each CSRuleVariableValue lookup runs under the rule
' currently set. Every appended code is logged with AddHistoryLogEntryStandardValueRule, and the
' updated string is returned because rc arrives by value.
Imports WeltaRia.DataAccessInterface


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends a right-hand code for assemblies 169 and 130 and returns rc, unchanged when nothing
    ''' matches. The glazing answers tested by the first two rules do not overlap, and the helper's
    ''' sash values are disjoint from the second rule's, so at most one code is added per call for
    ''' stable answers. Example: assembly 169 with glazing "Single Exterior &amp; Interior" and sash
    ''' "MSA VR-C3-0" fails both rules here but matches the C3/C6 list, so the helper returns rc
    ''' &amp; "MSAC3R-EXT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83960(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        ' The rule number must be set before the condition below, because the rule variable
        ' lookups receive oRule. Later checks overwrite it, so moving a check moves it under a
        ' different rule.
        oRule.SetMainProperties(83958, 0, 0, 285, 0, 0)

        ' AssemblyID is tested first, so AndAlso skips the answer lookups for other assemblies.
        ' Assembly 169 matches only thermo glazing on both sides, while 130 also accepts thermo
        ' exterior with a single interior.
        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
            sValue = "MSTEXR"
            ' Codes are concatenated with no separator, so the code is joined directly onto
            ' whatever rc already held.
            rc &= sValue

            ' The log receives both the accumulated string and the code just added, under the same
            ' rule number set above.
            AddHistoryLogEntryStandardValueRule(83958, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSTEXR")
        End If


        ' This reset is needed even when the previous rule did not fire, since otherwise these
        ' lookups would run under 83958.
        oRule.SetMainProperties(83996, 0, 0, 285, 0, 0)

        ' For 169 this fires only with single or thermo-exterior-single-interior glazing and a
        ' sash answer of exactly "No Reinforcement" or "Reinforced Meeting Sash". For 130, single
        ' glazing suffices whatever the sash answer. An MSA VR sash value on assembly 169
        ' therefore misses here and is handled by the gate below.
        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
            sValue = "MSAEXR"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(83996, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSAEXR")
        End If


        ' This gating rule is set with 0 in the position where the part rules pass 285.
        oRule.SetMainProperties(84004, 0, 0, 0, 0, 0)

        ' Matches the four C3 values and the five C6 values with no assembly test; the helper
        ' applies the assembly restriction itself.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
            ' The helper re-points oRule to its own rule number, and its result must be assigned
            ' back because rc is passed by value.
            rc = GetWindowPartIDValue_Case285_R84004(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Adds "MSAC3R-EXT" only for assembly 169 with single or thermo-exterior-single-interior
    ''' glazing. For assembly 130, or for thermo glazing on both sides, it returns rc unchanged even
    ''' though the caller's sash test passed.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R84004(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        oRule.SetMainProperties(84003, 0, 0, 285, 0, 0)

        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
            sValue = "MSAC3R-EXT"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(84003, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSAC3R-EXT")
        End If

        ' Returns rc unchanged when the condition fails, so the caller's string is never cleared.
        Return rc
    End Function
    ''' <summary>
    ''' Left-hand counterpart of the right-hand function. It uses the same glazing tests for the
    ''' thermo code but splits the sash answers differently: the second rule excludes only the five
    ''' C6 values, so C3 answers get the plain "MSAEXL" and only C6 answers reach the helper.
    ''' Example: assembly 169 with single glazing and sash "MSA VR-C3-1" appends "MSAEXL". The same
    ''' window with "MSA VR-C6-2" fails that rule, and the helper appends "MSAC3L-INT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83993(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        ' As on the right-hand side, each check sets its own rule number first so that the lookups
        ' below run under it.
        oRule.SetMainProperties(83992, 0, 0, 285, 0, 0)

        ' Uses the same assembly and glazing combinations as the right-hand thermo rule and yields
        ' "MSTEXL", so the glazing answer alone decides between this code and the next rule's.
        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
            sValue = "MSTEXL"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(83992, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSTEXL")
        End If


        oRule.SetMainProperties(84000, 0, 0, 285, 0, 0)

        ' For 169, any sash answer outside the C6 list passes, including "No Reinforcement",
        ' "Reinforced Meeting Sash" and the C3 values. For 130, single glazing passes regardless
        ' of sash. The C6 exclusions keep a 169 window from receiving both this code and the
        ' helper's code.
        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior") Then
            sValue = "MSAEXL"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(84000, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSAEXL")
        End If


        ' As in the right-hand gate, 0 replaces 285 in this rule's properties.
        oRule.SetMainProperties(84014, 0, 0, 0, 0, 0)

        ' Only the C6 values lead to the helper. C3 answers on a matching 169 window have already
        ' received "MSAEXL" above, and nothing on this side maps C3 to a reinforcement code.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.UserInput, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.none, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
            ' Reassignment carries back any code the helper appends.
            rc = GetWindowPartIDValue_Case285_R84014(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Adds "MSAC3L-INT" under the same assembly and glazing conditions as the right-hand helper,
    ''' so for assembly 130 it returns rc unchanged. A 130 window with single glazing has already
    ''' received "MSAEXL" regardless of its sash answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R84014(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        oRule.SetMainProperties(84013, 0, 0, 285, 0, 0)

        ' Thermo glazing on both sides is excluded here, so such a window with a C6 sash answer
        ' receives only "MSTEXL" from the first rule.
        If (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.UserInput, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.none, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
            sValue = "MSAC3L-INT"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(84013, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.part, "MSAC3L-INT")
        End If

        Return rc
    End Function
End Class
