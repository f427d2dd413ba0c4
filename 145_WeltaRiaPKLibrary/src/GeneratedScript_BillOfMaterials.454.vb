' Builds a window part code from the glazing method and meeting-sash reinforcement answers for a
' fixed set of assembly IDs, appending each matching code to the incoming string rc and logging
' every append to the BOM history. GetWindowPartIDValue_Case285_R83989 runs its rule blocks in a
' fixed order, and for certain reinforcement answers hands off to
' GetWindowPartIDValue_Case285_R84006 and GetWindowPartIDValue_Case285_R84015, which can each
' append one more code, for assembly 169 and 171 respectively. All three methods share one
' BOMRule, resetting it with SetMainProperties before each test. They take rc by value and return
' the grown string, so callers must use the return value.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.ProCostLibrary
Imports ZALDETIA.BusinessLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' The first four blocks never overlap: they split on assembly group (169/130 versus 171/132)
    ''' and on glazing answers that don't coincide, so at most one of MSTEXR, MSTEXL, MSAEXR or
    ''' MSAEXL is appended, and the two gated helpers add at most one more. Example: assembly 171,
    ''' "Single Exterior &amp; Interior", "MSA VR-C6-2" fails block 84001, R84006 adds nothing for
    ''' 171, and R84015 turns "" into "MSAC3L-INT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83989(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds only the code that the current block appends; each matching block overwrites it,
        ' and it is never returned on its own.
        Dim vReturnValueWhenNoPartMatched As String = String.Empty
        ' Each block sets the rule's main properties before its test, so every CSRuleVariableValue
        ' call in that condition is made under that rule id, and the same id is the one logged if
        ' the block fires.
        oRule.SetMainProperties(83988, 0, 0, 285, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (169 and Thermo E&I) or (130 and
        ' Thermo E&I) or (130 and Thermo Exterior Single Interior). The AssemblyID test comes
        ' first in each branch, so a non-matching assembly short-circuits before
        ' CSRuleVariableValue is called. Assembly 169 with "Thermo Exterior Single Interior" fails
        ' here and is left to rule 83997.
        If _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" _
          OrElse _
          AssemblyID = 130 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" _
          OrElse _
          AssemblyID = 130 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            vReturnValueWhenNoPartMatched = "MSTEXR"
            ' Appends rather than assigns, so rc keeps what the caller passed: "ABC" becomes
            ' "ABCMSTEXR".
            rc &= vReturnValueWhenNoPartMatched
            ' The log gets the rule id, the whole rc after the append, and, as its last argument,
            ' only the code just added, with -1 for the two other numeric arguments around PartID.
            AddHistoryLogEntryStandardValueRule(83988, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSTEXR")
        End If

        ' Mirrors rule 83988 for assemblies 171 and 132 and appends MSTEXL; 171 matches only on
        ' "Thermo Exterior & Interior", while 132 also accepts "Thermo Exterior Single Interior".
        oRule.SetMainProperties(83994, 0, 0, 285, 0, 0)
        If _
          AssemblyID = 171 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" _
          OrElse _
          AssemblyID = 132 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" _
          OrElse _
          AssemblyID = 132 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            vReturnValueWhenNoPartMatched = "MSTEXL"
            rc &= vReturnValueWhenNoPartMatched
            AddHistoryLogEntryStandardValueRule(83994, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSTEXL")
        End If

        oRule.SetMainProperties(83997, 0, 0, 285, 0, 0)
        ' For 169, glazing "Single Exterior & Interior" or "Thermo Exterior Single Interior"
        ' passes only when the reinforcement answer is exactly "No Reinforcement" or "Reinforced
        ' Meeting Sash". A 169 window with any "MSA VR-" answer therefore gets no MSAEXR. For 130
        ' the glazing answer alone decides.
        If _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" _
          OrElse _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" _
          OrElse _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement" _
          OrElse _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash" _
          OrElse _
          AssemblyID = 130 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            ' Only one of the first four blocks can reach this point for a given input, so this
            ' append never stacks with MSTEXR.
            vReturnValueWhenNoPartMatched = "MSAEXR"
            rc &= vReturnValueWhenNoPartMatched
            AddHistoryLogEntryStandardValueRule(83997, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSAEXR")
        End If

        ' Rule for assemblies 171 and 132 that appends MSAEXL.
        oRule.SetMainProperties(84001, 0, 0, 285, 0, 0)
        ' For 171 the reinforcement test is negative: any answer other than the five "MSA VR-C6-n"
        ' values passes, including "MSA VR-C3-n", "No Reinforcement" and an empty answer. Example:
        ' 171, "Single Exterior & Interior", "MSA VR-C3-1" appends MSAEXL here and nothing later,
        ' because R84006 acts only for 169 and a C3 value fails the 84015 gate.
        If _
          AssemblyID = 171 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4" _
          OrElse _
          AssemblyID = 171 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-0" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-1" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-2" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-3" _
          AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) <> "MSA VR-C6-4" _
          OrElse _
          AssemblyID = 132 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
            vReturnValueWhenNoPartMatched = "MSAEXL"
            rc &= vReturnValueWhenNoPartMatched
            ' Logged under 84001, the id set before this block's test.
            AddHistoryLogEntryStandardValueRule(84001, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSAEXL")
        End If

        ' Gate rule: it passes 0 in the fourth position, where the leaf rules pass 285, and tests
        ' only the reinforcement answer. Assembly and glazing are checked inside the helper.
        oRule.SetMainProperties(84006, 0, 0, 0, 0, 0)
        ' Accepts the four C3 values and the five C6 values, so a C6 answer passes both this gate
        ' and the 84015 gate below.
        If _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
            ' Reassignment is required because rc is passed ByVal. The helper also leaves oRule
            ' set to 84005.
            rc = GetWindowPartIDValue_Case285_R84006(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Gate for the C6 answers only. For 169 with a C6 answer both helpers run but only R84006
        ' appends; for 171 only R84015 appends.
        oRule.SetMainProperties(84015, 0, 0, 0, 0, 0)
        If _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-0" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-1" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-2" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-3" _
          OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.s_0_None, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4" Then
            ' When this call runs, oRule is left set to 84016 after the method returns; otherwise
            ' it stays on 84015, because SetMainProperties changes the shared rule in place.
            rc = GetWindowPartIDValue_Case285_R84015(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' If no block matched, rc comes back exactly as it was passed in, for example still empty.
        Return rc

    End Function

    ''' <summary>
    ''' Leaf for gate 84006: appends "MSAC3R-EXT" only for assembly 169 with glazing "Single
    ''' Exterior &amp; Interior" or "Thermo Exterior Single Interior", and otherwise returns rc
    ''' unchanged. The caller has already checked the reinforcement answer, so it isn't tested again
    ''' here.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R84006(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Same role as in the caller: holds only the code this block appends.
        Dim vReturnValueWhenNoPartMatched As String = String.Empty
        ' Points the shared rule at leaf id 84005 with 285 in the fourth position, as in the
        ' caller's assembly-specific rules, before the glazing answer is read.
        oRule.SetMainProperties(84005, 0, 0, 285, 0, 0)
        ' Both branches need assembly 169, and 169 is tested first, so any other assembly skips
        ' the glazing lookups.
        If _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" _
          OrElse _
          AssemblyID = 169 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            vReturnValueWhenNoPartMatched = "MSAC3R-EXT"
            ' Extends whatever rc already holds, for example "MSAEXR" from the caller is not
            ' possible here for a C-series answer, so a 169 window with "MSA VR-C3-0" goes from ""
            ' to "MSAC3R-EXT".
            rc &= vReturnValueWhenNoPartMatched
            ' Logged under 84005, the leaf id set above, not under the gate id 84006.
            AddHistoryLogEntryStandardValueRule(84005, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSAC3R-EXT")
        End If

        ' Returns rc with at most one code added; the caller must store it.
        Return rc

    End Function

    ''' <summary>
    ''' Leaf for gate 84015, with the same shape as R84006 but for assembly 171, appending
    ''' "MSAC3L-INT". It is reached only with a C6 reinforcement answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R84015(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim vReturnValueWhenNoPartMatched As String = String.Empty
        ' Leaves the shared rule on 84016 whether or not the test below matches; the caller
        ' returns without resetting it.
        oRule.SetMainProperties(84016, 0, 0, 285, 0, 0)
        ' Only 171 passes, with either glazing answer. Example: 171 with "Thermo Exterior Single
        ' Interior" and "MSA VR-C6-0" appends here, after block 84001 in the caller has already
        ' rejected that C6 answer.
        If _
          AssemblyID = 171 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Single Exterior & Interior" _
          OrElse _
          AssemblyID = 171 AndAlso _
          CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.tUserInputVariables, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.s_0_None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
            vReturnValueWhenNoPartMatched = "MSAC3L-INT"
            rc &= vReturnValueWhenNoPartMatched
            ' Logs the full rc after the append, plus the single code "MSAC3L-INT" as the last
            ' argument.
            AddHistoryLogEntryStandardValueRule(84016, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartBuilderRule, BomHistoryTargets.ITEM, "MSAC3L-INT")
        End If

        ' Returns rc unchanged for any assembly other than 171 or any other glazing answer.
        Return rc

    End Function

End Class
