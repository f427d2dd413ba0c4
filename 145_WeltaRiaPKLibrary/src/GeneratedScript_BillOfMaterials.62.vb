' Decides, for one window and one assembly instruction, whether each of a series of filtering
' cases keeps that instruction: True keeps it, and False means a check failed. Each method wraps
' the source window in its own case-specific WindowInfo_WNAIE type. It evaluates named custom
' conditions through CustomCondition, passing a CustomWindowBOMExclusionConditionParam built from
' the same window, and stores each result on the wrapper. Every failed check is recorded through
' AddHistoryLogEntryFilterRule with a rule number of its own, the assembly and instruction IDs,
' and the FilteringCondition and WindowStandardFilteredOut tags. Cases 272–276, 292–296 and 303
' test ICAP185, and cases 309–323 test ICAP299. Case 299 combines a nested condition pair, a
' second condition and a string match on two style answers.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns True when condition ICAP185 holds for the window and False otherwise, and writes
    ''' history rule 59194 only in the False case. Trace: if CF_ICAP185 ends up False, bActionPassed
    ''' becomes False, the log receives "False" as its value text, and the method returns False. If
    ''' CF_ICAP185 is True, nothing is logged and True comes back.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case292(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Starting at True means a case with no failing check keeps the instruction; only the
        ' failure branches lower it, and nothing in the method raises it back.
        Dim bActionPassed As Boolean = True

        ' The local shares its name with its type AWindow and holds the same reference as
        ' SourceWindow; the wrapper is built from AWindow while the condition parameter below is
        ' built from SourceWindow.
        Dim AWindow As AWindow = SourceWindow
        ' Each case has its own wrapper type, here WindowInfo_WNAIE292, which exposes the stored
        ' result CF_ICAP185 and its companion flag CFNotSet_ICAP185 for this window.
        Dim DependencyWindow As WindowInfo_WNAIE292 = New WindowInfo_WNAIE292(AWindow)

        ' CustomCondition is called only while the flag says no value is stored; after the result
        ' is written the flag is cleared, so later reads of CF_ICAP185 through this wrapper use
        ' the stored value without calling it again.
        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' A False condition rejects the instruction; a True one leaves bActionPassed unchanged and
        ' writes no history.
        If (Not DependencyWindow.CF_ICAP185) Then
            ' CStr of the flag just set to False always yields the text "False" here, so the
            ' logged value string records the rejection itself.
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59194, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Applies the same ICAP185 test as case 292, but through a separate WindowInfo_WNAIE293
    ''' instance and under rule 59195.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case293(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE293 = New WindowInfo_WNAIE293(AWindow)

        ' Within this method CustomCondition runs at most once, and the rejection test that
        ' follows reads the stored CF_ICAP185.
        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        If (Not DependencyWindow.CF_ICAP185) Then
            ' The rejection is logged with AssemblyID and InstructionID exactly as received, so
            ' the entry names the specific instruction that was filtered out.
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59195, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Rule 59196 belongs to this case. The rule numbers for cases 292–296 run consecutively from
    ''' 59194, so each entry maps to one method in this file.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case294(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE294 = New WindowInfo_WNAIE294(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            ' The condition parameter wraps SourceWindow rather than the case wrapper, so
            ' CustomCondition receives the window itself, while the result is kept on
            ' WindowInfo_WNAIE294.
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59196, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        ' Returns True unless the single ICAP185 test failed.
        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP185 under rule 59197 through WindowInfo_WNAIE295. With a single check there are
    ''' two outcomes: True with no log entry, or False with exactly one entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case295(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE295 = New WindowInfo_WNAIE295(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' The Not inverts the stored condition, so CustomCondition returning True means the
        ' instruction is kept.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59197, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Last of the 292–296 run, logging rule 59198. The two target arguments are the same in every
    ''' call in this file, so only the rule number and the IDs distinguish the entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case296(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE296 = New WindowInfo_WNAIE296(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        If (Not DependencyWindow.CF_ICAP185) Then
            ' The two -1 arguments are fixed in every call in this file, and the assembly and
            ' instruction IDs fill the pair before them.
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59198, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Cases 272–276 reuse the ICAP185 test with their own wrapper types. Their rule numbers
    ''' continue the same sequence at 59199 even though the case numbers drop back to 272.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case272(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE272 = New WindowInfo_WNAIE272(AWindow)

        ' If the wrapper already holds a value for ICAP185, that stored CF_ICAP185 is used as is
        ' and CustomCondition is not called.
        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59199, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP185 under rule 59200 through WindowInfo_WNAIE273, with the same flow as case 272.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case273(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE273 = New WindowInfo_WNAIE273(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' This test must come after the guard, so that it reads a value CustomCondition has just
        ' written whenever the flag was still set.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59200, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP185 under rule 59201 through WindowInfo_WNAIE274.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case274(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE274 = New WindowInfo_WNAIE274(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' When the condition is True, the whole If block is skipped, nothing is logged, and the
        ' initial True is returned.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59201, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP185 under rule 59202 through WindowInfo_WNAIE275.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case275(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE275 = New WindowInfo_WNAIE275(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' A rejection sets the result and writes its log entry in the same branch, so every False
        ' return from this method has exactly one matching history entry.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59202, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP185 under rule 59203 through WindowInfo_WNAIE276, closing the 272–276 run.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case276(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE276 = New WindowInfo_WNAIE276(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' The log call's own result is not used, so it cannot change the value this method
        ' returns.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59203, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Case 303 also tests ICAP185 and logs rule 59204, which follows the sequence of the previous
    ''' cases rather than the case number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case303(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE303 = New WindowInfo_WNAIE303(AWindow)

        If (DependencyWindow.CFNotSet_ICAP185) Then
            DependencyWindow.CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP185 = False
        End If

        ' Same rejection path as the other ICAP185 cases; only the wrapper type and the rule
        ' number differ.
        If (Not DependencyWindow.CF_ICAP185) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59204, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Runs three checks in turn and rejects if any fails, logging each failure under its own rule.
    ''' Rule 58690 is logged when A11I596C3 and A11I596C4 are both False, 58910 when ICAP48 is
    ''' False, and 61467 when either style answer equals "Dynastie Moulding Pattern". No check
    ''' returns early, so one call can write up to three entries. Example: C3 False, C4 False,
    ''' ICAP48 True and the door style matching gives entries 58690 and 61467 and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case299(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE299 = New WindowInfo_WNAIE299(AWindow)

        ' A True A11I596C3 passes the whole first check on its own, and A11I596C4 is then never
        ' evaluated.
        If (DependencyWindow.CFNotSet_A11I596C3) Then
            DependencyWindow.CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_A11I596C3 = False
        End If

        If (Not DependencyWindow.CF_A11I596C3) Then
            ' This guard sits inside the branch where C3 is False, so when C3 is True it is
            ' skipped and CFNotSet_A11I596C4 keeps whatever value the wrapper started with.
            If (DependencyWindow.CFNotSet_A11I596C4) Then
                DependencyWindow.CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                DependencyWindow.CFNotSet_A11I596C4 = False
            End If

            ' Only C3 False together with C4 False fails, so in effect the first check passes when
            ' C3 OrElse C4 holds.
            If (Not DependencyWindow.CF_A11I596C4) Then
                bActionPassed = False
                _
                    AddHistoryLogEntryFilterRule(58690, CStr(bActionPassed),
                        AssemblyID, InstructionID,
                        -1, -1,
                        BomHistoryActions.FilteringCondition,
                        BomHistoryTargets.WindowStandardFilteredOut
                    )

            End If
        End If

        ' ICAP48 is evaluated whatever the first check's outcome, so an instruction already
        ' rejected still has an ICAP48 failure logged separately.
        If (DependencyWindow.CFNotSet_ICAP48) Then
            DependencyWindow.CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP48 = False
        End If

        If (Not DependencyWindow.CF_ICAP48) Then
            ' bActionPassed may already be False here, and setting it again changes nothing; the
            ' separate entry records that this check failed on its own.
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(58910, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        ' This check uses no custom condition. It compares two answer strings on the wrapper with
        ' VB's = operator, and OrElse skips the sidelite answer when the door answer already
        ' matches. Unlike the other checks, a match here rejects the instruction.
        If ((DependencyWindow.QV2_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") OrElse (DependencyWindow.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern")) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(61467, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        ' Returns True only when C3 or C4 held, ICAP48 held, and neither style answer matched.
        Return bActionPassed
    End Function

    ''' <summary>
    ''' Cases 309–323 test condition ICAP299 instead, each through its own WindowInfo_WNAIE wrapper
    ''' and with one rule per case from 59205, so 309 logs 59205 and 323 logs 59219.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case309(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE309 = New WindowInfo_WNAIE309(AWindow)

        ' Uses the same evaluate-on-demand guard as the ICAP185 cases, here on the
        ' CFNotSet_ICAP299 and CF_ICAP299 pair.
        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59205, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59206 through WindowInfo_WNAIE310.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case310(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE310 = New WindowInfo_WNAIE310(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' A False ICAP299 rejects the instruction; a True one returns the initial True with no log
        ' entry.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59206, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59207 through WindowInfo_WNAIE311.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case311(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE311 = New WindowInfo_WNAIE311(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The test reads the stored field, which the guard has just filled if the flag was still
        ' set.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59207, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59208 through WindowInfo_WNAIE312.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case312(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE312 = New WindowInfo_WNAIE312(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        If (Not DependencyWindow.CF_ICAP299) Then
            ' The value text logged here is always "False", because the flag was set on the line
            ' before.
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59208, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59209 through WindowInfo_WNAIE313.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case313(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE313 = New WindowInfo_WNAIE313(AWindow)

        ' The condition name passed as text matches the field pair being filled; both must change
        ' together if the condition changes.
        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59209, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59210 through WindowInfo_WNAIE314.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case314(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE314 = New WindowInfo_WNAIE314(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' Only this one branch can lower the result, so the method returns False exactly when
        ' ICAP299 is False.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59210, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59211 through WindowInfo_WNAIE315.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case315(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE315 = New WindowInfo_WNAIE315(AWindow)

        ' The condition parameter is built from SourceWindow, the same reference the wrapper was
        ' built from.
        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59211, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59212 through WindowInfo_WNAIE316.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case316(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE316 = New WindowInfo_WNAIE316(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The rejection entry carries AssemblyID and InstructionID as received, so it identifies
        ' this instruction.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59212, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59213 through WindowInfo_WNAIE317.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case317(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE317 = New WindowInfo_WNAIE317(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' With one check there are two outcomes: True with no entry, or False with one entry under
        ' 59213.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59213, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59214 through WindowInfo_WNAIE318.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case318(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE318 = New WindowInfo_WNAIE318(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The Not turns a True condition into a keep, so CustomCondition returning True leaves
        ' bActionPassed at True.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59214, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59215 through WindowInfo_WNAIE319.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case319(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE319 = New WindowInfo_WNAIE319(AWindow)

        ' When a value is already stored, CustomCondition is skipped and the existing CF_ICAP299
        ' decides the result.
        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59215, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59216 through WindowInfo_WNAIE320.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case320(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE320 = New WindowInfo_WNAIE320(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The same two target tags as in every other case mark this entry as a filtering-condition
        ' rejection.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59216, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59217 through WindowInfo_WNAIE321.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case321(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE321 = New WindowInfo_WNAIE321(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The result and its log entry are set together, so a False return always has its 59217
        ' entry.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59217, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59218 through WindowInfo_WNAIE322.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case322(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE322 = New WindowInfo_WNAIE322(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' The log call's result is ignored, so only the condition decides what is returned.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59218, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

    ''' <summary>
    ''' Checks ICAP299 under rule 59219 through WindowInfo_WNAIE323, the last number in the
    ''' 59194–59219 sequence used by the single-condition cases.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case323(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bActionPassed As Boolean = True

        Dim AWindow As AWindow = SourceWindow
        Dim DependencyWindow As WindowInfo_WNAIE323 = New WindowInfo_WNAIE323(AWindow)

        If (DependencyWindow.CFNotSet_ICAP299) Then
            DependencyWindow.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            DependencyWindow.CFNotSet_ICAP299 = False
        End If

        ' A False ICAP299 rejects the instruction and logs 59219; otherwise the method returns
        ' True without logging.
        If (Not DependencyWindow.CF_ICAP299) Then
            bActionPassed = False
            _
                AddHistoryLogEntryFilterRule(59219, CStr(bActionPassed),
                    AssemblyID, InstructionID,
                    -1, -1,
                    BomHistoryActions.FilteringCondition,
                    BomHistoryTargets.WindowStandardFilteredOut
                )

        End If

        Return bActionPassed
    End Function

End Class
