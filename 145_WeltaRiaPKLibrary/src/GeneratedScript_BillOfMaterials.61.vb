' Implements a batch of assembly-instruction filtering rules for the bill-of-materials class, with
' one private Boolean function per case. Each function wraps the source window in its own
' WindowInfo type, evaluates one or more named custom conditions through CustomCondition, and
' returns False when a rule excludes the assembly. Condition results are cached on the wrapper in
' a pair of members, a CFNotSet_ flag and a CF_ value, so each condition is computed before its
' value is first read and is not recomputed while the flag stays cleared. Every exclusion also
' writes a history entry through AddHistoryLogEntryFilterRule under a rule-specific number, so the
' returned Boolean and the history log agree.
Imports System
Imports System.Math
Imports ZALDETIA.Universal
Imports ZALDETIA.DataServices
Imports ZALDETIA.Services
Imports WeltaRia.PKLibrary.ExtensionMethods
Imports WeltaRia.PKLibrary.AssemblyInstructionFilteringAPI

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns True unless custom condition ICAP162 comes back False. In that case it returns False
    ''' and logs rule 59169. For example, a window where ICAP162 is False yields False and exactly
    ''' one Exclude entry against this assembly and instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case269(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        ' Starts at True so that a window passing every rule keeps the assembly. Only a triggered
        ' rule lowers it, and nothing in the method raises it again.
        Dim RuleStatus As Boolean = True
        ' A new wrapper is built from SourceWindow on each call, and the members below are read
        ' and written on that instance through the With block.
        With New WindowInfo_WNAIE269(SourceWindow)
            ' The flag guards the cached value. CustomCondition runs only while the flag is True,
            ' and clearing the flag afterwards marks CF_ICAP162 as holding a computed result for
            ' any later read on this wrapper.
            If .CFNotSet_ICAP162 Then
                ' CustomCondition receives the condition key as a string plus a parameter object
                ' built from the same window the wrapper reads, so both see one window state.
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            ' The rule fires on a False condition, so ICAP162 describes when the assembly may
            ' stay, not when it is removed.
            If Not .CF_ICAP162 Then
                RuleStatus = False
                ' RuleStatus was just set to False, so the logged status text is always "False".
                ' The two -1 arguments and the Exclude and Assembly values are the same for every
                ' rule in this batch, and only the rule number changes.
                AddHistoryLogEntryFilterRule(59169, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' Applies the same ICAP162 check as the previous case through its own wrapper type and logs
    ''' rule 59170 on exclusion.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case270(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE270(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                ' Each method has its own rule number, so the history shows which case caused an
                ' exclusion even though the condition key is shared.
                AddHistoryLogEntryFilterRule(59170, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 182. If the condition is False, it logs 59171 and returns False.
    ''' Otherwise it returns True with no log entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case182(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE182(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59171, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 183. An exclusion is recorded as 59172.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case183(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE183(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                ' The log call happens only on the excluding branch, so a passing window leaves no
                ' history entry for this rule.
                AddHistoryLogEntryFilterRule(59172, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 271, logging 59173 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case271(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE271(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59173, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 184, logging 59174 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case184(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE184(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59174, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 163. This and cases 164 to 168 below follow the same shape, with rule
    ''' numbers 59175 through 59180.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case163(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE163(SourceWindow)
            If .CFNotSet_ICAP162 Then
                ' The cache is only as fresh as the wrapper instance. A value stored here is
                ' reused by later reads on the same wrapper, not by a later call that builds a new
                ' wrapper.
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59175, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 164, logging 59176 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case164(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE164(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59176, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 165, logging 59177 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case165(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE165(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59177, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 166, logging 59178 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case166(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE166(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59178, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 167, logging 59179 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case167(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE167(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59179, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP162 rule for case 168, logging 59180 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case168(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE168(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59180, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' Combines three independent rules, and each one can set RuleStatus to False and add its own
    ''' history entry. The result is False if any of the three fires, so one call can log up to
    ''' three entries: 58664, 58884 and 61466.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case185(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        ' Carries the running result of the three-condition chain below. It is True only while
        ' every condition checked so far has come back False.
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE185(SourceWindow)
            ' First link of the chain. Unlike the later links, A11I596C2 is always evaluated,
            ' because nothing gates it.
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ' Negates the cached value, so ConditionMet becomes True when A11I596C2 is False.
            ConditionMet = Not .CF_A11I596C2
            ' Short-circuits the chain. A11I596C3 is evaluated only if the first condition was
            ' False, which avoids calling CustomCondition for conditions that cannot change the
            ' outcome.
            If ConditionMet Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                ConditionMet = Not .CF_A11I596C3
            End If
            ' Same gating for the third condition. For example, if C2 is False but C3 is True,
            ' ConditionMet becomes False here, C4 is never computed, and its flag stays set.
            If ConditionMet Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                ConditionMet = Not .CF_A11I596C4
            End If
            ' Reached with True only when all three conditions were False, for example C2, C3 and
            ' C4 all False. That combination excludes the assembly under rule 58664.
            If ConditionMet Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(58664, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
            ' This check runs whatever the chain decided. A window can fail both this rule and the
            ' chain, and both entries are then logged.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' ICAP48 follows the same convention as the other single checks: a False value
            ' excludes the assembly.
            If Not .CF_ICAP48 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(58884, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
            ' Compares the wrapper's two answer values with an exact string literal joined by
            ' OrElse. A match on either answer is enough, and the sidelite answer is not read when
            ' the door answer already matches.
            If .QV2_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" OrElse _
                .QV4_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" Then
                ' RuleStatus may already be False from an earlier rule. Setting it again is
                ' harmless, and this rule still adds its own 61466 entry.
                RuleStatus = False
                AddHistoryLogEntryFilterRule(61466, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        ' Returns the combined result of all three rules. Because no branch resets RuleStatus to
        ' True, any single exclusion decides the outcome.
        Return RuleStatus
    End Function
    ''' <summary>
    ''' First of a batch of cases keyed on custom condition ICAP185. If ICAP185 is False, this one
    ''' returns False and logs rule 58665.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case278(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE278(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                ' Unlike the other ICAP185 cases, this rule number falls outside the 59181 to
                ' 59193 range used below, so it should not be assumed to be sequential when
                ' searching the history.
                AddHistoryLogEntryFilterRule(58665, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 279, logging 59181 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case279(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE279(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59181, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 280, logging 59182 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case280(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE280(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59182, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 281, logging 59183 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case281(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE281(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59183, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 282, logging 59184 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case282(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE282(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59184, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 283, logging 59185 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case283(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE283(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59185, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 284, logging 59186 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case284(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE284(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59186, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 285, logging 59187 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case285(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE285(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59187, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 301, logging 59188. The case number breaks the numeric order of its
    ''' neighbours, but the rule number continues the sequence.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case301(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE301(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59188, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 287, logging 59189 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case287(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE287(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59189, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 288, logging 59190 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case288(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE288(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59190, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 289, logging 59191 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case289(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE289(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59191, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' ICAP185 rule for case 290, logging 59192 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case290(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE290(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59192, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        Return RuleStatus
    End Function
    ''' <summary>
    ''' Last ICAP185 rule, for case 291, logging 59193. Like every single-condition case here, it
    ''' returns True with no history entry when ICAP185 is True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case291(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim RuleStatus As Boolean = True
        With New WindowInfo_WNAIE291(SourceWindow)
            If .CFNotSet_ICAP185 Then
                .CF_ICAP185 = CustomCondition("ICAP185", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP185 = False
            End If
            If Not .CF_ICAP185 Then
                RuleStatus = False
                AddHistoryLogEntryFilterRule(59193, RuleStatus.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
            End If
        End With
        ' The With block has ended, so the wrapper and its cached condition values are not
        ' reachable from the caller, which gets only this Boolean.
        Return RuleStatus
    End Function

End Class
