' Adds rule functions for window case 286 to the bill-of-materials rule class. They build a part
' ID string by appending fixed part codes. Each function takes the running string rc and resets
' the shared oRule with SetMainProperties before each rule. It then tests AssemblyID together with
' the glazing-method and meeting-sash answers, which CSRuleVariableValue reads from winProps. On a
' match it appends a code and writes a history log entry. Rules run in source order, so several
' matches concatenate, and two functions route rc through a nested rule function gated on the
' meeting-sash answer.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccessObjects
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Windows Logic"

#Region "Window WNPC286 Case"


#Region "Rule 84123"
    'SetMainProperties( 84123, 0, 0, 286, 0, 0 ) 'Default( 0, 0, 0, 0, 0, 0 ) 
    Private Function GetWindowPartIDValue_Case286_R84123(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' returnVal only holds the code a rule is about to add. The running result lives in rc,
        ' which is passed ByVal, so appended text reaches the caller only through the returned
        ' value.
        Dim returnVal As String = String.Empty
        'Rules 84124
        oRule.SetMainProperties(84124, 0, 0, 286, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as three assembly-and-answer pairs
        ' joined by OrElse. With rule 84125 the pairs are disjoint, so at most one of the two
        ' codes is added. This rule takes 170 or 131 with Thermo Exterior & Interior, and 131 with
        ' Thermo Exterior Single Interior.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            ' The same literal is repeated as the last argument of the history call. Changing one
            ' without the other would log a different code from the one appended.
            returnVal = "MSTEXL"
            ' Concatenation builds a new string: if rc arrived as "X" it becomes "XMSTEXL". The
            ' history entry below records that combined value, not just the code.
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84124, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSTEXL")
        End If


        'Rules 84125
        oRule.SetMainProperties(84125, 0, 0, 286, 0, 0)
        ' SetMainProperties was just called with 84125, so this condition is evaluated under this
        ' rule's number. Assembly 170 with Thermo Exterior Single Interior lands here and gets
        ' MSAEXL. Assembly 131 with the same answer got MSTEXL from rule 84124 instead.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            returnVal = "MSAEXL"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84125, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAEXL")
        End If

        ' Any AssemblyID other than 170 or 131, or an answer matching none of the listed strings,
        ' returns rc exactly as passed in.
        Return rc
    End Function

#End Region

#Region "Rule 84128"
    'SetMainProperties( 84128, 0, 0, 286, 0, 0 ) 'Default( 0, 0, 0, 0, 0, 0 ) 
    Private Function GetWindowPartIDValue_Case286_R84128(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnVal As String = String.Empty
        'Rules 84129
        oRule.SetMainProperties(84129, 0, 0, 286, 0, 0)
        ' Same assembly and glazing pairs as rule 84124, but this rule appends MSTEXR. A match
        ' here excludes rule 84130, which lists only the other glazing answers for these
        ' assemblies.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            returnVal = "MSTEXR"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84129, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSTEXR")
        End If


        'Rules 84130
        oRule.SetMainProperties(84130, 0, 0, 286, 0, 0)
        ' This groups as five OrElse alternatives, each an AndAlso chain. For assembly 170 the
        ' meeting-sash answer must also be No Reinforcement or Reinforced Meeting Sash. Assembly
        ' 131 needs only Single Exterior & Interior and ignores QV19. Example: 170, Single
        ' Exterior & Interior, No Reinforcement matches the first alternative and appends MSAEXR.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            returnVal = "MSAEXR"
            ' Appending keeps any codes already in rc in front of this one.
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84130, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAEXR")
        End If


        'Rules 84131
        oRule.SetMainProperties(84131, 0, 0, 0, 0, 0)
        ' Gate for the nested rule set 84131: the QV19 answer must be one of the four MSA VR-C3
        ' values. The fourth SetMainProperties argument is 0 here rather than 286, so oRule holds
        ' that state while these checks run. For assembly 170 this gate and rule 84130 cannot both
        ' pass, because 84130 needs QV19 to be No Reinforcement or Reinforced Meeting Sash.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" Then
            ' The nested function returns rc with its own addition, so the assignment is needed;
            ' calling it without assigning would drop MSAC3R-INT.
            rc = GetWindowPartIDValue_Case286_R84131(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Trace: AssemblyID 170, Thermo Exterior Single Interior and QV19 MSA VR-C3-2 skip 84129
        ' and 84130 and pass the gate. Rule 84132 then appends MSAC3R-INT, so the result is rc
        ' followed by MSAC3R-INT.
        Return rc
    End Function

#End Region

#Region "Rule 84131"
    'Book 0, Rule 84131, Table 84131
    'SetMainProperties( 84131, 0, 0, 0, 0, 0 ) 'Default( 0, 0, 0, 0, 0, 0 ) 
    Private Function GetWindowPartIDValue_Case286_R84131(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnVal As String = String.Empty
        'Rules 84132
        oRule.SetMainProperties(84132, 0, 0, 286, 0, 0)
        ' This function is reached only through the QV19 gate, so only assembly and glazing are
        ' checked here. Only assembly 170 can match, so for 131 the gate may pass yet rc returns
        ' unchanged. SetMainProperties switches oRule back to 286 in the fourth position for this
        ' rule.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            returnVal = "MSAC3R-INT"
            ' The history entry below logs the full rc after this append, together with
            ' AssemblyID, PartID and the code.
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84132, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAC3R-INT")
        End If

        ' Returning rc rather than returnVal keeps the caller's text as the prefix of the result.
        Return rc
    End Function

#End Region

#Region "Rule 84133"
    'SetMainProperties( 84133, 0, 0, 286, 0, 0 ) 'Default( 0, 0, 0, 0, 0, 0 ) 
    Private Function GetWindowPartIDValue_Case286_R84133(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnVal As String = String.Empty
        'Rules 84134
        oRule.SetMainProperties(84134, 0, 0, 286, 0, 0)
        ' Rules 84134 to 84137 split by assembly. Assemblies 170 and 131 yield MSTEXR or MSAEXR,
        ' while 171 and 132 yield MSTEXL or MSAEXL. Within one assembly, the glazing answers
        ' listed for the two codes do not overlap. So a call appends at most one of these four
        ' codes before reaching the gate.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            returnVal = "MSTEXR"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84134, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSTEXR")
        End If


        'Rules 84135
        oRule.SetMainProperties(84135, 0, 0, 286, 0, 0)
        ' Assembly 171 qualifies only with Thermo Exterior & Interior, while 132 qualifies with
        ' either thermo answer. Assembly 171 with Thermo Exterior Single Interior falls to rule
        ' 84137 instead.
        If AssemblyID = 171 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" OrElse
           AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" OrElse
           AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
            returnVal = "MSTEXL"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84135, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSTEXL")
        End If


        'Rules 84136
        oRule.SetMainProperties(84136, 0, 0, 286, 0, 0)
        ' Same conditions as rule 84130. Assembly 170 also needs a QV19 answer of No Reinforcement
        ' or Reinforced Meeting Sash, while 131 needs only Single Exterior & Interior.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" OrElse
           AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            returnVal = "MSAEXR"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84136, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAEXR")
        End If


        'Rules 84137
        oRule.SetMainProperties(84137, 0, 0, 286, 0, 0)
        ' Example: AssemblyID 132 with Single Exterior & Interior fails rules 84134 to 84136 and
        ' matches the third alternative here, appending MSAEXL. Assembly 171 with either
        ' single-interior answer also lands here.
        If AssemblyID = 171 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" OrElse
           AssemblyID = 171 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" OrElse
           AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            returnVal = "MSAEXL"
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84137, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAEXL")
        End If


        'Rules 84140
        oRule.SetMainProperties(84140, 0, 0, 0, 0, 0)
        ' Gate for nested rule set 84140, with the same four MSA VR-C3 answers as the 84131 gate
        ' and again 0 as the fourth argument. It is checked last, so any code it leads to follows
        ' a code added above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Glass, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" Then
            ' The nested rule only appends for assembly 170, so callers with 171, 132 or 131 pass
            ' through it with rc unchanged.
            rc = GetWindowPartIDValue_Case286_R84140(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Trace: AssemblyID 131, Single Exterior & Interior and QV19 MSA VR-C3-1 append MSAEXR via
        ' rule 84136 and pass the gate. Rule 84141 then adds nothing because it needs 170, so the
        ' result is rc followed by MSAEXR.
        Return rc
    End Function

#End Region

#Region "Rule 84140"
    'Book 0, Rule 84140, Table 84140
    'SetMainProperties( 84140, 0, 0, 0, 0, 0 ) 'Default( 0, 0, 0, 0, 0, 0 ) 
    Private Function GetWindowPartIDValue_Case286_R84140(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnVal As String = String.Empty
        'Rules 84141
        oRule.SetMainProperties(84141, 0, 0, 286, 0, 0)
        ' Same test and code as rule 84132; only the rule number recorded in oRule and in the
        ' history entry differs.
        If AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior" OrElse
           AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            returnVal = "MSAC3R-INT"
            ' For assembly 170 only the gate can lead here, because the glazing answers of rule
            ' 84134 and the QV19 answers of rule 84136 exclude an MSA VR-C3 case with these
            ' answers.
            rc += returnVal

            'HISTORY LOG RECORDS
            AddHistoryLogEntryStandardValueRule(84141, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Create, BomHistoryTargets.BillOfMaterialRecord, "MSAC3R-INT")
        End If

        ' Assemblies other than 170, or glazing Thermo Exterior & Interior, return rc unchanged.
        Return rc
    End Function

#End Region
#End Region

#End Region

End Class
