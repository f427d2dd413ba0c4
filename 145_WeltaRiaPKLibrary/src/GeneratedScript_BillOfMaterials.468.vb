' Builds a part ID string for window assemblies 131, 132, 170 and 171 by appending fixed code
' fragments to a string passed in by the caller. Each fragment is chosen from the glazing method
' and reinforced meeting sash answers held in winProps. The main function checks its rules in a
' fixed order. For each rule it stamps a rule ID onto the shared oRule, tests the answers through
' CSRuleVariableValue, and on a match appends a code and logs a history entry. Two sash-driven
' rules hand off to helper functions that repeat this pattern for one more rule each. Because rc
' is passed ByVal, the built string only comes back through return values.
Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports ZALDETIA.DataAccessInterface.Base
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Direct Ship Component"

#Region "Window"
    ''' <summary>
    ''' Runs six rules in order against the incoming rc and returns rc with every matching code
    ''' appended. An AssemblyID other than 131, 132, 170 or 171 matches nothing here or in either
    ''' helper, so rc comes back unchanged. If several rules match, their codes are joined in rule
    ''' order with no separator.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83893(ByVal AssemblyID As Integer, _
                             ByVal PartID As Integer, _
                             ByVal rc As String, _
                             ByVal oRule As BOMRule, _
                             ByVal winProps As WindowInfo_WNPC286, _
                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Value = String.Empty
        ' Each rule sets oRule before its test because the same oRule is passed into every
        ' CSRuleVariableValue call. Moving a test above its SetMainProperties would evaluate it
        ' under the previous rule's settings.
        oRule.SetMainProperties(83892, 0, 0, 286, 0, 0)
        ' Both thermo glazing answers give MSTEXR on assembly 132, but only "Thermo Exterior &
        ' Interior" does on 171. For example, 132 with "Thermo Exterior Single Interior" appends
        ' MSTEXR.
        If ((AssemblyID = 171 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"))) OrElse ((AssemblyID = 132 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"))) OrElse ((AssemblyID = 132 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) Then
            Value = "MSTEXR"
            ' The history entry gets the string after the append, so the logged rc holds every
            ' code added so far, not just this rule's code.
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSTEXR
            AddHistoryLogEntryStandardValueRule(83892, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSTEXR")
        End If

        oRule.SetMainProperties(83898, 0, 0, 286, 0, 0)
        ' Mirrors the previous rule for assemblies 170 and 131: both thermo answers on 131, only
        ' "Thermo Exterior & Interior" on 170.
        If ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"))) OrElse ((AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"))) OrElse ((AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) Then
            Value = "MSTEXL"
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSTEXL
            AddHistoryLogEntryStandardValueRule(83898, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSTEXL")
        End If

        oRule.SetMainProperties(83901, 0, 0, 286, 0, 0)
        ' On assembly 171, single glazing or thermo-exterior/single-interior glazing gives MSAEXR
        ' unless the sash answer is one of MSA VR-C6-0 to MSA VR-C6-4. The C6 answers are routed
        ' to the MSAC3R-INT rule further down instead. For example, 171 with "Single Exterior &
        ' Interior" and "MSA VR-C3-1" appends MSAEXR here, while "MSA VR-C6-2" appends nothing
        ' here. Assembly 132 needs only single glazing.
        If ((AssemblyID = 171 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior")) AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4")) OrElse ((AssemblyID = 171 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3") AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4")) OrElse ((AssemblyID = 132 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) Then
            Value = "MSAEXR"
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSAEXR
            AddHistoryLogEntryStandardValueRule(83901, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSAEXR")
        End If

        oRule.SetMainProperties(83904, 0, 0, 286, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as four assembly-170 branches plus one
        ' assembly-131 branch. On 170, the glazing must be single or
        ' thermo-exterior/single-interior, and the sash answer must be exactly "No Reinforcement"
        ' or "Reinforced Meeting Sash". On 131, single glazing alone is enough.
        If ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) AndAlso ((CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) AndAlso ((CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) AndAlso ((CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) AndAlso ((CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse ((AssemblyID = 131 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) Then
            ' Assembly 170 with a C3 or C6 sash answer fails every branch above, so that case only
            ' gets a code through the MSAC3L-EXT helper.
            Value = "MSAEXL"
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSAEXL
            AddHistoryLogEntryStandardValueRule(83904, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSAEXL")
        End If

        ' The two dispatch rules pass 0 as the fourth argument, where the code-producing rules
        ' pass 286. Each helper sets 286 again before its own test.
        oRule.SetMainProperties(83915, 0, 0, 0, 0, 0)
        ' Tests the sash answer only, against the four C3 answers and the five C6 answers. The
        ' assembly and glazing checks are left to the helper.
        If (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4") Then
            ' rc must be reassigned from the return value, because the helper appends to its own
            ' ByVal copy.
            rc = GetWindowPartIDValue_Case286_R83915(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' This call is needed after the helper returns. The helper leaves oRule set to rule 83916,
        ' and without the reset the next test would run under that rule.
        oRule.SetMainProperties(83910, 0, 0, 0, 0, 0)
        ' Only the five C6 answers qualify here, so a C3 answer can reach the MSAC3L-EXT helper
        ' but never the MSAC3R-INT helper.
        If (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3") OrElse (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", 1, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, 0, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4") Then
            ' Example: assembly 171, single glazing, "MSA VR-C6-2". MSAEXR was skipped above, and
            ' the call at the previous dispatch added nothing because that helper requires 170.
            ' Here the helper appends MSAC3R-INT, so that is the only code added.
            rc = GetWindowPartIDValue_Case286_R83910(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Adds MSAC3L-EXT for a C3 or C6 reinforced sash. It is reached only from the sash test in the
    ''' main function, so the sash answer is already known to be one of those nine values when it
    ''' runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83915(ByVal AssemblyID As Integer, _
                             ByVal PartID As Integer, _
                             ByVal rc As String, _
                             ByVal oRule As BOMRule, _
                             ByVal winProps As WindowInfo_WNPC286, _
                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Value = String.Empty
        ' Restores 286 as the fourth argument, which the dispatching rule had set to 0, before the
        ' glazing answer is read.
        oRule.SetMainProperties(83916, 0, 0, 286, 0, 0)
        ' Only assembly 170 qualifies, with either single glazing or
        ' thermo-exterior/single-interior glazing. For example, 170 with "Single Exterior &
        ' Interior" and "MSA VR-C3-0" fails the MSAEXL rule but appends MSAC3L-EXT here.
        If ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) OrElse ((AssemblyID = 170 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) Then
            Value = "MSAC3L-EXT"
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSAC3L-EXT
            AddHistoryLogEntryStandardValueRule(83916, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSAC3L-EXT")
        End If


        ' Returns rc unchanged when the test fails, so the caller's reassignment keeps the codes
        ' already built.
        Return rc
    End Function
    ''' <summary>
    ''' Adds MSAC3R-INT for a C6 reinforced sash. It is reached only from the second sash test, so
    ''' the sash answer is already one of MSA VR-C6-0 to MSA VR-C6-4.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83910(ByVal AssemblyID As Integer, _
                             ByVal PartID As Integer, _
                             ByVal rc As String, _
                             ByVal oRule As BOMRule, _
                             ByVal winProps As WindowInfo_WNPC286, _
                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Value = String.Empty
        ' Logs and evaluates under rule 83909, with 286 restored as the fourth argument after the
        ' 0 set by the dispatching rule.
        oRule.SetMainProperties(83909, 0, 0, 286, 0, 0)
        ' Only assembly 171 qualifies, with single glazing or thermo-exterior/single-interior
        ' glazing. These are the same 171 cases that the C6 exclusion in the MSAEXR rule turned
        ' away, so that combination still gets a code.
        If ((AssemblyID = 171 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"))) OrElse ((AssemblyID = 171 AndAlso (CSRuleVariableValue(oRule, New PKLibrary.RuleVariable("QV18_Glass_GlazingMethodAnswer", 1, winProps.QV18_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"))) Then
            Value = "MSAC3R-INT"
            rc &= Value
            'AddHistoryLogEntry: Added equation value for MSAC3R-INT
            AddHistoryLogEntryStandardValueRule(83909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.TestingNotes, "MSAC3R-INT")
        End If


        ' Hands back rc, with or without the appended code, for the main function to reassign
        ' before it runs its remaining rules.
        Return rc
    End Function
#End Region
#End Region
End Class
