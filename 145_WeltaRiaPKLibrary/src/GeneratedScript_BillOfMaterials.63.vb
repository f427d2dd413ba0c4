' Holds a set of private filter rules for assembly instructions. Each rule takes a window, an
' assembly ID and an instruction ID and returns a Boolean that starts True and turns False when a
' named custom condition does not hold. Every method builds its own WindowInfo_WNAIE object from
' the window and uses that object's CFNotSet_/CF_ field pair to run CustomCondition lazily,
' passing a CustomWindowBOMExclusionConditionParam that wraps the same window. When the stored
' value is False, the method writes a history entry with a fixed rule number, the
' Assembly_Hide_Win action and the Assemblies target, then returns False. The two IDs only reach
' that log call and never affect the condition itself.
Imports WeltaRia.DocumentGeneric
Imports Contracts = WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 324 passes (True) when condition ICAP299 holds for SourceWindow; otherwise it logs rule
    ''' 59220 and returns False. Example: if CustomCondition yields False, Expn0_Result becomes
    ''' True, RuleResult drops to False and exactly one entry is written.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case324(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Defaults to True, so a window that satisfies the check passes and leaves no history
        ' entry.
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        ' A new info object is built from SourceWindow on each call, and the flag test below
        ' decides whether CustomCondition must run for it.
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE324(SourceWindow)
        ' Lazy evaluation: CustomCondition runs only while the object reports the value as unset.
        ' Clearing the flag afterwards makes any later read on this object reuse CF_ICAP299
        ' instead of evaluating again.
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        ' The negation makes the branch fire on a failed condition. CF_ICAP299 True gives False
        ' here, and the rule passes untouched.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' RuleResult is set before this call, so the entry records False. The trailing -1, -1
            ' pair is passed unchanged in every log call in these rules.
            AddHistoryLogEntryFilterRule(59220, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Same ICAP299 check as case 324, but it goes through WindowInfo_WNAIE325 and logs rule 59221.
    ''' Those two values are the only differences between the methods.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case325(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE325(SourceWindow)
        ' If this guard were dropped, CF_ICAP299 would be read without CustomCondition ever having
        ' stored a result on this object.
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' Rule 59221 differs from case 324's 59220, so history entries from the two checks can
            ' be told apart.
            AddHistoryLogEntryFilterRule(59221, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' ICAP299 check for case 326, logging rule 59222 on failure. AssemblyID and InstructionID only
    ''' travel into that entry and never change the returned value.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case326(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE326(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        ' Trace: CF_ICAP299 False gives Expn0_Result True, so False is returned and entry 59222 is
        ' written. CF_ICAP299 True logs nothing and returns True.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59222, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' ICAP299 check for case 327 with rule 59223. Cases 324 through 327 use rule numbers 59220
    ''' through 59223 in order.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case327(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        ' The info type is specific to case 327, while the condition name and parameter type match
        ' the other ICAP299 rules.
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE327(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' Reached only when ICAP299 is False for this window. At most one entry is written per
            ' call.
            AddHistoryLogEntryFilterRule(59223, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 300 reuses condition ICAP299 with rule 59224, which continues the numbering after case
    ''' 327. Rule numbers here therefore do not follow case numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case300(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE300(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        ' Expn0_Result is reassigned from the cached field, so it reflects the stored value even
        ' when this object had already been evaluated.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59224, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 304, rule 59225: one lazy ICAP299 evaluation followed by at most one log entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case304(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE304(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            ' The parameter object wraps the same SourceWindow that built the info object, so the
            ' condition and its cache refer to one window.
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' A non-hidden outcome writes nothing, so the history only contains failures of this
            ' rule.
            AddHistoryLogEntryFilterRule(59225, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 305 checks ICAP299 through WindowInfo_WNAIE305 and logs rule 59226 when the condition
    ''' is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case305(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE305(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        ' With CF_ICAP299 True, Expn0_Result is False, the If is skipped and RuleResult stays
        ' True.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59226, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 306 checks ICAP299 and logs rule 59227 on failure. Its result depends only on the
    ''' condition's value for SourceWindow.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case306(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE306(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' The BomHistoryActions and BomHistoryTargets values match those of every other rule
            ' here; only the rule number distinguishes this entry.
            AddHistoryLogEntryFilterRule(59227, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 307 checks ICAP299 through WindowInfo_WNAIE307 and logs rule 59228 if the condition
    ''' does not hold.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case307(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE307(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            ' The flag and cache fields both belong to this call's object, so each call of this
            ' method evaluates the condition anew unless the constructor already marks it as set.
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59228, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 308 checks ICAP299 and logs rule 59229, the last number in the 59220 to 59229 run used
    ''' by the ICAP299 rules.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case308(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE308(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP299 Then
            Expn0_WindowInfo.CF_ICAP299 = CustomCondition("ICAP299", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP299 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP299
        If Expn0_Result = True Then
            RuleResult = False
            ' Example: a window for which CustomCondition("ICAP299", ...) gives False produces one
            ' entry numbered 59229 and a False return.
            AddHistoryLogEntryFilterRule(59229, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 328 runs two independent checks on one WindowInfo_WNAIE328: A11I596C4 (rule 58716) and
    ''' ICAP48 (rule 58936). Both always run, and RuleResult only moves from True to False, so one
    ''' failing condition is enough for False. Example: A11I596C4 False and ICAP48 True gives entry
    ''' 58716 and False; both False gives 58716 then 58936.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case328(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE328(SourceWindow)
        ' The first check has its own flag and cache pair, separate from those used for ICAP48
        ' below.
        If Expn0_WindowInfo.CFNotSet_A11I596C4 Then
            Expn0_WindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_A11I596C4 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_A11I596C4
        If Expn0_Result = True Then
            RuleResult = False
            ' This rule number sits outside the 592xx range used by the single-check rules in this
            ' set.
            AddHistoryLogEntryFilterRule(58716, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        ' There is no early return after the first failure, so the second condition is still
        ' evaluated and logged. Adding a Return above would lose entry 58936 for windows that fail
        ' both checks.
        If Expn0_WindowInfo.CFNotSet_ICAP48 Then
            Expn0_WindowInfo.CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP48 = False
        End If
        ' Expn0_Result is reused for the second check, and the value left from the first check is
        ' overwritten here.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP48
        If Expn0_Result = True Then
            ' RuleResult may already be False from the first check. Assigning it again changes
            ' nothing, and this entry also records False.
            RuleResult = False
            AddHistoryLogEntryFilterRule(58936, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' From case 335 on, the rules test condition ICAP328 instead of ICAP299, with rule numbers
    ''' starting at 59230.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case335(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE335(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        ' CF_ICAP328 False makes Expn0_Result True, which hides the assembly and writes entry
        ' 59230.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59230, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 336 checks ICAP328 through WindowInfo_WNAIE336 and logs rule 59231 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case336(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE336(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            ' Written only after RuleResult becomes False. A passing window returns True with no
            ' entry.
            AddHistoryLogEntryFilterRule(59231, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 337 checks ICAP328 and logs rule 59232 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case337(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE337(SourceWindow)
        ' The condition is computed and cached only while the flag reports it as unset, so
        ' CustomCondition runs at most once per object for this name.
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59232, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 338 checks ICAP328 and logs rule 59233 if the condition does not hold.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case338(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE338(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59233, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 339 checks ICAP328 through WindowInfo_WNAIE339 and logs rule 59234.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case339(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE339(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        ' Trace: CF_ICAP328 True gives False here, the log is skipped and the method returns True.
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59234, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 340 checks ICAP328 and logs rule 59235 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case340(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE340(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59235, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 341 checks ICAP328 and logs rule 59236 on failure, which ends the strictly sequential
    ''' part of this run.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case341(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE341(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59236, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 342 logs 59239, not 59237, while cases 343 and 345 use 59237 and 59238. Read each rule
    ''' number from its method rather than inferring it from position.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case342(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE342(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            ' Entry 59239 belongs to case 342 even though it is numbered after the entries of
            ' cases 343 and 345.
            AddHistoryLogEntryFilterRule(59239, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 343 checks ICAP328 and logs rule 59237 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case343(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE343(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            ' Rule 59237 follows 59236 from case 341, even though case 342 comes between them in
            ' this file.
            AddHistoryLogEntryFilterRule(59237, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 345 checks ICAP328 through WindowInfo_WNAIE345 and logs rule 59238.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case345(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE345(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59238, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 346 checks ICAP328 and logs rule 59240, which resumes ascending order after case 342's
    ''' 59239.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case346(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE346(SourceWindow)
        ' Same lazy pattern as the other ICAP328 rules, here applied to a WindowInfo_WNAIE346
        ' object.
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59240, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 347 checks ICAP328 and logs rule 59241 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case347(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE347(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59241, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 348 checks ICAP328 and logs rule 59242 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case348(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE348(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59242, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 349 checks ICAP328 and logs rule 59243 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case349(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE349(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59243, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Cases 350, 351 and 352 log 59254, 59253 and 59252, so their rule numbers count down as the
    ''' case number rises.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case350(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE350(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            ' Example: ICAP328 False for this window produces entry 59254 and a False return.
            ' ICAP328 True returns True silently.
            AddHistoryLogEntryFilterRule(59254, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 351 checks ICAP328 through WindowInfo_WNAIE351 and logs rule 59253 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case351(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE351(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59253, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        Return RuleResult
    End Function
    ''' <summary>
    ''' Case 352 checks ICAP328 and logs rule 59252, the lowest number among the last three rules.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case352(ByVal SourceWindow As Contracts.AWindow,
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResult As Boolean = True
        Dim Expn0_Result As Boolean
        Dim Expn0_WindowInfo As New WindowInfo_WNAIE352(SourceWindow)
        If Expn0_WindowInfo.CFNotSet_ICAP328 Then
            Expn0_WindowInfo.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            Expn0_WindowInfo.CFNotSet_ICAP328 = False
        End If
        Expn0_Result = Not Expn0_WindowInfo.CF_ICAP328
        If Expn0_Result = True Then
            RuleResult = False
            AddHistoryLogEntryFilterRule(59252, RuleResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly_Hide_Win, BomHistoryTargets.Assemblies)
        End If
        ' The result is True unless ICAP328 was False, in which case entry 59252 has already been
        ' written.
        Return RuleResult
    End Function

End Class
