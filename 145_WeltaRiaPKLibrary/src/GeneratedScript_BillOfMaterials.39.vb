' Decides whether assembly instructions stay in a window's bill of materials: each function
' returns True to keep an instruction and False to exclude it. Each function wraps the window in a
' WindowInfo object for its case number. It tests question answers and named custom conditions
' against that object, and records every exclusion or re-inclusion through
' AddHistoryLogEntryFilterRule before returning. The case 432 function runs many rules in sequence
' and caches each custom-condition result on its WindowInfo, so a condition shared by several
' rules is computed once. It passes that same object to a helper that handles a second group of
' assembly IDs.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Starts from keep (True) and runs every rule block in turn. A block that matches sets the
    ''' result to False and logs an Excluded entry. Nothing in this function sets it back to True,
    ''' so one matching block is enough to exclude. Blocks keep running after an exclusion, so one
    ''' call can log several entries. Only AssemblyID 15 or 16 can match the blocks in this
    ''' function; the IDs listed at the end go to the helper instead.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case432(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        ' Window is the same reference as SourceWindow; it is only used to build the WindowInfo,
        ' while every condition parameter below is built from SourceWindow directly.
        Dim Window As AWindow = SourceWindow
        Dim Matched As Boolean
        ' One WindowInfo serves the whole call. Its CF_ fields hold custom-condition results, and
        ' each CFNotSet_ flag records whether its CF_ field still needs filling. A condition named
        ' in several blocks is therefore computed once here, and because the object is passed
        ' along, the helper reuses it too.
        Dim WinInfo As New WindowInfo_WNAIE432(Window)
        With WinInfo
            ' First rule, Inswing path: assembly 15 with A11I519Cf and A11I519Csl true and
            ' IsHingedOnLeftSL false. Example: answer "Inswing", both conditions true,
            ' IsHingedOnLeftSL false gives Matched True and an exclusion. With IsHingedOnLeftSL
            ' true this path fails and the Outswing path below is tried, which also fails because
            ' the answer is not "Outswing".
            Matched = AssemblyID = 15 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Inswing"
            If Matched Then
                ' Lazy fill used throughout: the named condition is evaluated only while its
                ' CFNotSet_ flag is set, then stored, then the flag is cleared so later checks
                ' read the stored value instead of calling CustomCondition again.
                If .CFNotSet_A11I519Cf Then
                    ' Each evaluation gets a new parameter object wrapping SourceWindow, together
                    ' with the condition name as a string.
                    .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cf = False
                End If
                Matched = .CF_A11I519Cf
            End If
            ' Every later test is guarded by If Matched, so once a test fails the remaining
            ' conditions of this path are not evaluated and their cache entries stay unfilled for
            ' now.
            If Matched Then
                If .CFNotSet_A11I519Csl Then
                    .CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Csl = False
                End If
                Matched = .CF_A11I519Csl
            End If
            If Matched Then
                If .CFNotSet_IsHingedOnLeftSL Then
                    .CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsHingedOnLeftSL = False
                End If
                ' The Inswing path requires this condition to be false; the Outswing path below
                ' mirrors it with IsHingedOnRightSL.
                Matched = Not .CF_IsHingedOnLeftSL
            End If
            ' Reached when the Inswing path failed at any step, including when AssemblyID is not
            ' 15. Matched is recomputed from scratch, so the Outswing path is an alternative to
            ' the Inswing path, not a continuation of it.
            If Not Matched Then
                Matched = AssemblyID = 15 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Outswing"
                If Matched Then
                    If .CFNotSet_A11I519Cf Then
                        .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Cf = False
                    End If
                    Matched = .CF_A11I519Cf
                End If
                If Matched Then
                    If .CFNotSet_A11I519Csl Then
                        .CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Csl = False
                    End If
                    Matched = .CF_A11I519Csl
                End If
                If Matched Then
                    If .CFNotSet_IsHingedOnRightSL Then
                        .CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_IsHingedOnRightSL = False
                    End If
                    Matched = Not .CF_IsHingedOnRightSL
                End If
            End If
            ' Matched is true here only when one of the two paths passed all of its tests.
            If Matched Then
                ReturnCode = False
                ' CStr(ReturnCode) is always "False" at this point because it was assigned just
                ' before. The first argument differs in each block and identifies in the history
                ' which rule fired.
                AddHistoryLogEntryFilterRule(57428, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Assigning Matched starts a new rule, discarding the previous block's outcome, while
            ' ReturnCode keeps any earlier False. This block and the next two share one shape for
            ' assembly 16: a numbered set (A11I517C2 with A11I520 here) plus the same swing and
            ' hinge checks as the first rule.
            Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Inswing"
            If Matched Then
                If .CFNotSet_A11I517C2 Then
                    .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C2 = False
                End If
                Matched = .CF_A11I517C2
            End If
            If Matched Then
                If .CFNotSet_A11I520Cf Then
                    .CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Cf = False
                End If
                Matched = .CF_A11I520Cf
            End If
            If Matched Then
                If .CFNotSet_A11I520Csl Then
                    .CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Csl = False
                End If
                Matched = .CF_A11I520Csl
            End If
            If Matched Then
                If .CFNotSet_IsHingedOnLeftSL Then
                    .CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsHingedOnLeftSL = False
                End If
                Matched = Not .CF_IsHingedOnLeftSL
            End If
            If Not Matched Then
                ' With an "Outswing" answer the Inswing attempt stopped at its first test, so the
                ' conditions here are evaluated now unless an earlier rule already cached them.
                Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Outswing"
                If Matched Then
                    If .CFNotSet_A11I517C2 Then
                        .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C2 = False
                    End If
                    Matched = .CF_A11I517C2
                End If
                If Matched Then
                    If .CFNotSet_A11I520Cf Then
                        .CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I520Cf = False
                    End If
                    Matched = .CF_A11I520Cf
                End If
                If Matched Then
                    If .CFNotSet_A11I520Csl Then
                        .CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I520Csl = False
                    End If
                    Matched = .CF_A11I520Csl
                End If
                If Matched Then
                    If .CFNotSet_IsHingedOnRightSL Then
                        .CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_IsHingedOnRightSL = False
                    End If
                    Matched = Not .CF_IsHingedOnRightSL
                End If
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57429, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Same shape as the previous rule with A11I517C3 and the A11I521 conditions.
            ' IsHingedOnLeftSL and IsHingedOnRightSL may already be cached from earlier rules and
            ' are then read without another CustomCondition call.
            Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Inswing"
            If Matched Then
                If .CFNotSet_A11I517C3 Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                Matched = .CF_A11I517C3
            End If
            If Matched Then
                If .CFNotSet_A11I521Cf Then
                    .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Cf = False
                End If
                Matched = .CF_A11I521Cf
            End If
            If Matched Then
                If .CFNotSet_A11I521Csl Then
                    .CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Csl = False
                End If
                Matched = .CF_A11I521Csl
            End If
            If Matched Then
                If .CFNotSet_IsHingedOnLeftSL Then
                    .CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsHingedOnLeftSL = False
                End If
                Matched = Not .CF_IsHingedOnLeftSL
            End If
            If Not Matched Then
                Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Outswing"
                If Matched Then
                    If .CFNotSet_A11I517C3 Then
                        .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C3 = False
                    End If
                    Matched = .CF_A11I517C3
                End If
                If Matched Then
                    If .CFNotSet_A11I521Cf Then
                        .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Cf = False
                    End If
                    Matched = .CF_A11I521Cf
                End If
                If Matched Then
                    If .CFNotSet_A11I521Csl Then
                        .CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Csl = False
                    End If
                    Matched = .CF_A11I521Csl
                End If
                If Matched Then
                    If .CFNotSet_IsHingedOnRightSL Then
                        .CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_IsHingedOnRightSL = False
                    End If
                    Matched = Not .CF_IsHingedOnRightSL
                End If
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57430, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Same shape again with A11I517C4 and the A11I522 conditions, completing the three
            ' assembly 16 swing rules.
            Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Inswing"
            If Matched Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                Matched = .CF_A11I517C4
            End If
            If Matched Then
                If .CFNotSet_A11I522Cf Then
                    .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Cf = False
                End If
                Matched = .CF_A11I522Cf
            End If
            If Matched Then
                If .CFNotSet_A11I522Csl Then
                    .CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Csl = False
                End If
                Matched = .CF_A11I522Csl
            End If
            If Matched Then
                If .CFNotSet_IsHingedOnLeftSL Then
                    .CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsHingedOnLeftSL = False
                End If
                Matched = Not .CF_IsHingedOnLeftSL
            End If
            If Not Matched Then
                Matched = AssemblyID = 16 AndAlso .QV2_UnitType_SwingOrientationAnswer = "Outswing"
                If Matched Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    Matched = .CF_A11I517C4
                End If
                If Matched Then
                    If .CFNotSet_A11I522Cf Then
                        .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Cf = False
                    End If
                    Matched = .CF_A11I522Cf
                End If
                If Matched Then
                    If .CFNotSet_A11I522Csl Then
                        .CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Csl = False
                    End If
                    Matched = .CF_A11I522Csl
                End If
                If Matched Then
                    If .CFNotSet_IsHingedOnRightSL Then
                        .CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_IsHingedOnRightSL = False
                    End If
                    Matched = Not .CF_IsHingedOnRightSL
                End If
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57431, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Rules from here ignore the swing answer. Assembly 15 is excluded when A11I519Cf and
            ' A11I519Cdr hold and A11I519Clt does not. A11I519Cf is read from the cache only if
            ' the first rule got past its answer check; otherwise it is evaluated here.
            Matched = AssemblyID = 15
            If Matched Then
                If .CFNotSet_A11I519Cf Then
                    .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cf = False
                End If
                Matched = .CF_A11I519Cf
            End If
            If Matched Then
                If .CFNotSet_A11I519Cdr Then
                    .CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cdr = False
                End If
                Matched = .CF_A11I519Cdr
            End If
            If Matched Then
                If .CFNotSet_A11I519Clt Then
                    .CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Clt = False
                End If
                Matched = Not .CF_A11I519Clt
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57786, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Assembly 16 is excluded when A11I519Cf, A11I517C1, A11I519Cdr and A11I519Crt are all
            ' true; unlike the three rules that follow, none of its conditions is negated.
            Matched = AssemblyID = 16
            If Matched Then
                If .CFNotSet_A11I519Cf Then
                    .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cf = False
                End If
                Matched = .CF_A11I519Cf
            End If
            If Matched Then
                If .CFNotSet_A11I517C1 Then
                    .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C1 = False
                End If
                Matched = .CF_A11I517C1
            End If
            If Matched Then
                If .CFNotSet_A11I519Cdr Then
                    .CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cdr = False
                End If
                Matched = .CF_A11I519Cdr
            End If
            If Matched Then
                If .CFNotSet_A11I519Crt Then
                    .CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Crt = False
                End If
                Matched = .CF_A11I519Crt
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57790, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Assembly 16 once for each numbered set in turn (C2 with 520 here, then C3 with 521
            ' and C4 with 522): the set's A11I517 condition and its Cf and Cdr conditions must be
            ' true and its Crt condition false.
            Matched = AssemblyID = 16
            If Matched Then
                If .CFNotSet_A11I517C2 Then
                    .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C2 = False
                End If
                Matched = .CF_A11I517C2
            End If
            If Matched Then
                If .CFNotSet_A11I520Cf Then
                    .CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Cf = False
                End If
                Matched = .CF_A11I520Cf
            End If
            If Matched Then
                If .CFNotSet_A11I520Cdr Then
                    .CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Cdr = False
                End If
                Matched = .CF_A11I520Cdr
            End If
            If Matched Then
                If .CFNotSet_A11I520Crt Then
                    .CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Crt = False
                End If
                Matched = Not .CF_A11I520Crt
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57787, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Second set of the pattern, reusing A11I517C3 and A11I521Cf if the swing rules above
            ' already cached them.
            Matched = AssemblyID = 16
            If Matched Then
                If .CFNotSet_A11I517C3 Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                Matched = .CF_A11I517C3
            End If
            If Matched Then
                If .CFNotSet_A11I521Cf Then
                    .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Cf = False
                End If
                Matched = .CF_A11I521Cf
            End If
            If Matched Then
                If .CFNotSet_A11I521Cdr Then
                    .CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Cdr = False
                End If
                Matched = .CF_A11I521Cdr
            End If
            If Matched Then
                If .CFNotSet_A11I521Crt Then
                    .CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Crt = False
                End If
                Matched = Not .CF_A11I521Crt
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57788, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Third set of the pattern; a false result from any earlier rule is unaffected
            ' whatever this one finds.
            Matched = AssemblyID = 16
            If Matched Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                Matched = .CF_A11I517C4
            End If
            If Matched Then
                If .CFNotSet_A11I522Cf Then
                    .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Cf = False
                End If
                Matched = .CF_A11I522Cf
            End If
            If Matched Then
                If .CFNotSet_A11I522Cdr Then
                    .CF_A11I522Cdr = CustomCondition("A11I522Cdr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Cdr = False
                End If
                Matched = .CF_A11I522Cdr
            End If
            If Matched Then
                If .CFNotSet_A11I522Crt Then
                    .CF_A11I522Crt = CustomCondition("A11I522Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Crt = False
                End If
                Matched = Not .CF_A11I522Crt
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57789, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If

            ' Hands the listed assembly IDs to the helper along with the current result and the
            ' shared WinInfo. None of these IDs can satisfy the blocks above, which all require 15
            ' or 16, so ReturnCode is still True when the helper receives it.
            If (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then
                ReturnCode = CSAssemblyInstructionFiltering_Case432_R66008(SourceWindow, AssemblyID, InstructionID, ReturnCode, WinInfo)
            End If
        End With
        ' False if any block or the helper excluded the instruction, otherwise True.
        Return ReturnCode
    End Function
    ''' <summary>
    ''' Excludes the instruction only when all four AcI532 conditions are false, stopping at the
    ''' first one that is true. Otherwise rc is returned unchanged, so the caller's result survives.
    ''' Results are cached on the caller's WindowInfo with the same flag pattern.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case432_R66008(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE432) As Boolean
        If winProps.CFNotSet_AcI532Chngw Then
            winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Chngw = False
        End If
        ' Negated from the start: a true AcI532Chngw alone keeps the instruction and leaves the
        ' other three conditions unevaluated.
        Dim Matched As Boolean = Not winProps.CF_AcI532Chngw
        If Matched Then
            If winProps.CFNotSet_AcI532Cstkw Then
                winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cstkw = False
            End If
            Matched = Not winProps.CF_AcI532Cstkw
        End If
        If Matched Then
            If winProps.CFNotSet_AcI532Cwstk Then
                winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwstk = False
            End If
            Matched = Not winProps.CF_AcI532Cwstk
        End If
        If Matched Then
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            Matched = Not winProps.CF_AcI532Cwhng
        End If
        If Matched Then
            rc = False
            AddHistoryLogEntryFilterRule(57587, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
        End If
        ' For the assembly IDs the caller routes here rc arrives as True, so a False result means
        ' this helper's own rule fired.
        Return (rc)
    End Function
    ''' <summary>
    ''' Keeps the instruction only when the frame prep answer equals "Yes"; any other text,
    ''' including "Unanswered", excludes it and logs the exclusion.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case239(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim Window As AWindow = SourceWindow
        ' This WindowInfo is used for a single answer read, so no condition caching is involved
        ' and the object is not kept in a variable.
        With New WindowInfo_WNAIE239(Window)
            If .QV2_Frame_PrepGrooveFrameforBrickAnswer <> "Yes" Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(8075, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If
        End With
        Return ReturnCode
    End Function
    ''' <summary>
    ''' Same test as case 239, read through a WindowInfo_WNAIE540 and logged with its own first
    ''' argument.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case540(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim Window As AWindow = SourceWindow
        With New WindowInfo_WNAIE540(Window)
            If .QV2_Frame_PrepGrooveFrameforBrickAnswer <> "Yes" Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(44547, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If
        End With
        Return ReturnCode
    End Function
    ''' <summary>
    ''' Excludes only when the brickmould-or-nail-fin answer is "Unanswered" or "None"; every other
    ''' answer keeps the instruction without writing a history entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case262(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim Window As AWindow = SourceWindow
        With New WindowInfo_WNAIE262(Window)
            If .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "None" Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(59070, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If
        End With
        Return ReturnCode
    End Function
    ''' <summary>
    ''' Excludes first, then backfills. The instruction is always marked excluded and logged, then
    ''' put back with an Included_Backfill entry when the answer is anything other than
    ''' "Unanswered", "None" or "Nail Fin Only". An answer outside those three logs both entries and
    ''' returns True; "Nail Fin Only" logs only the exclusion and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case479(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim Window As AWindow = SourceWindow
        With New WindowInfo_WNAIE479(Window)
            ' The condition is constant, so this exclusion entry is written on every call, even
            ' when the step below reverses the result.
            If True Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(28282, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
            End If
            ' Not (answer = "Unanswered") is the same as answer <> "Unanswered", so all three
            ' comparisons require the answer to differ from a listed value before the backfill
            ' applies.
            If Not (.QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered") AndAlso .QV2_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso .QV2_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" Then
                'Include it anyway.
                ReturnCode = True
                ' The history then holds an Excluded entry followed by an Included_Backfill entry
                ' for the same instruction, and the returned value matches the later one.
                AddHistoryLogEntryFilterRule(28284, CStr(ReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Included_Backfill, BomHistoryTargets.Instruction)
            End If
        End With
        Return ReturnCode
    End Function
End Class
