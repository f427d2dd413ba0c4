' Decides whether an assembly instruction stays in the bill of materials by testing one or two
' named custom conditions against the source window. Each function wraps SourceWindow in its own
' WindowInfo object. It reuses the condition result stored on that wrapper, or computes it through
' CustomCondition and stores it, clearing the wrapper's not-set flag. When a condition is False,
' the function returns False and writes a history entry with a literal number for that check, the
' assembly and instruction IDs, a Reevaluate action and an AssemblyInstruction target.
Imports WeltaRia
Imports WeltaRia.DataDictionary
Imports WeltaRia.Utility
Imports WeltaRia.Utility.Message
Imports WeltaRia.MathFunction

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CustomWindowBOMExclusionCondition class filtering rules"
    ''' <summary>
    ''' Returns True unless the ICAP62 condition is False for this window. For example, a False
    ''' condition sets Keep to False, writes one history entry carrying 59125 and the text "False",
    ''' and the function returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case80(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Keep starts True, so the instruction survives when the tested condition holds; only a
        ' failed condition lowers it.
        Dim Keep As Boolean = True
        ' The With target is created once here, so every dot-prefixed member below reads and
        ' writes this same wrapper over SourceWindow.
        With New WindowInfo_WNAIE80(SourceWindow)
            ' CustomCondition runs only when the wrapper reports the value unset; otherwise the
            ' stored CF_ICAP62 value is used as it is.
            If .CFNotSet_ICAP62 Then
                ' The condition is looked up by its name string, and the parameter object is built
                ' from the same SourceWindow the wrapper was made from, so both describe one
                ' window.
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                ' The flag is cleared only after the value has been stored. If CustomCondition
                ' throws, the flag stays set, and a later evaluation retries instead of reading a
                ' value that was never computed.
                .CFNotSet_ICAP62 = False
            End If
            ' A True condition skips this block, leaving Keep True and writing no history entry.
            If Not .CF_ICAP62 Then
                Keep = False
                ' CStr(Keep) can only give "False" at this point because Keep was just lowered;
                ' the two -1 arguments are passed unchanged in every function of this region.
                AddHistoryLogEntryFilterRule(59125, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' Same ICAP62 test as the previous function, but it reads the condition through a
    ''' WindowInfo_WNAIE81 wrapper and tags its history entry with 59126.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case81(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE81(SourceWindow)
            ' The cached value lives on this function's own wrapper type, so a result stored
            ' through WindowInfo_WNAIE80 is not read here by this code.
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59126, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE82; a failed condition is logged with 59126's
    ''' successor, 59127, and the function returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case82(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE82(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59127, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE83. Passing condition: returns True with no log
    ''' entry. Failing condition: logs 59128 and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case83(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE83(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59128, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE84, logging 59129 on failure; this completes the
    ''' run of functions numbered 80 to 84 that share this condition.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case84(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        ' The wrapper type, the condition name and the logged literal are the only parts that
        ' differ between these functions, so a change to the shared pattern must be made in each
        ' one.
        With New WindowInfo_WNAIE84(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59129, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' The ICAP62 test is also used by functions 63 to 68, each through its own wrapper; this one
    ''' uses WindowInfo_WNAIE63 and logs 59130 when the condition fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case63(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE63(SourceWindow)
            ' When the flag is already False, the previously stored CF_ICAP62 value decides the
            ' result without calling CustomCondition again.
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59130, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE64, logging 59131 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case64(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE64(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59131, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE65; its failure entry carries 59132.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case65(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE65(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59132, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE66; a False condition produces the entry tagged
    ''' 59133 and a False return.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case66(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE66(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59133, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE67; the failure entry carries 59134.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case67(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE67(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59134, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP62 check made through WindowInfo_WNAIE68, the last function in this region that tests
    ''' ICAP62; it logs 59135 on failure.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case68(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE68(SourceWindow)
            If .CFNotSet_ICAP62 Then
                .CF_ICAP62 = [CustomCondition]( _
                   "ICAP62", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP62 = False
            End If
            If Not .CF_ICAP62 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59135, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' Tests two conditions, ICAP220 and then ICAP48, and keeps the instruction only when both are
    ''' True. For example, if ICAP220 is True and ICAP48 is False, a single entry with 58833 is
    ''' written and False is returned; if both are False, entries with 9875 and 58833 are written in
    ''' that order.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case91(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE91(SourceWindow)
            ' Each condition has its own not-set flag and stored field on the wrapper, so one may
            ' be cached while the other still has to be computed.
            If .CFNotSet_ICAP220 Then
                .CF_ICAP220 = [CustomCondition]( _
                   "ICAP220", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP220 = False
            End If
            If Not .CF_ICAP220 Then
                Keep = False
                ' Control falls through after this entry rather than returning, so the second
                ' condition is still evaluated and logged even once Keep is already False.
                AddHistoryLogEntryFilterRule(9875, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
            ' ICAP48 is computed even when ICAP220 has already failed, so CustomCondition runs for
            ' it on every first evaluation regardless of the first outcome.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = [CustomCondition]( _
                   "ICAP48", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                Keep = False
                ' If both conditions fail, this call again passes "False"; Keep is never raised
                ' back to True once lowered.
                AddHistoryLogEntryFilterRule(58833, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        ' The result is the logical AND of both conditions, with one history entry for each
        ' condition that failed.
        Return Keep
    End Function
    ''' <summary>
    ''' Tests the ICAP91 condition through WindowInfo_WNAIE98 and returns False with a 59136 entry
    ''' when it fails. Functions 99 to 112 and 92 repeat the same test through their own wrappers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case98(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE98(SourceWindow)
            ' ICAP91 is cached under its own flag and field names, separate from the ICAP62 fields
            ' used by the earlier functions.
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59136, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE99; the failure entry carries 59137.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case99(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE99(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59137, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE100, logging 59138 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case100(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE100(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59138, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE101; on failure it writes 59139 and returns False,
    ''' otherwise True with no entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case101(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE101(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59139, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE102; its failure entry carries 59140.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case102(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE102(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59140, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE103, logging 59141 when the condition fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case103(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE103(SourceWindow)
            ' CustomCondition is reached only on the path where the wrapper's flag is still True;
            ' a wrapper that already holds the value skips straight to the test below.
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59141, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE104; the failure entry carries 59142.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case104(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE104(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59142, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE105, logging 59143 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case105(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE105(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59143, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE106; on failure it writes 59144 and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case106(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE106(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59144, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE107; the failure entry carries 59145.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case107(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE107(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59145, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE108, logging 59146 when the condition fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case108(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE108(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59146, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE109; the failure entry carries 59147.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE109(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59147, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE110, logging 59148 when the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case110(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE110(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59148, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE111; on failure it writes 59149 and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case111(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE111(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59149, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' ICAP91 check made through WindowInfo_WNAIE112, logging 59150 when the condition fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case112(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE112(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                AddHistoryLogEntryFilterRule(59150, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
    ''' <summary>
    ''' Although numbered 92, this function continues the ICAP91 run: it reads through
    ''' WindowInfo_WNAIE92 and logs 59151, the next literal after function 112's 59150.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case92(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Keep As Boolean = True
        With New WindowInfo_WNAIE92(SourceWindow)
            If .CFNotSet_ICAP91 Then
                .CF_ICAP91 = [CustomCondition]( _
                   "ICAP91", _
                   New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP91 = False
            End If
            If Not .CF_ICAP91 Then
                Keep = False
                ' Only one condition is tested here, so at most one history entry is written per
                ' call, and only when the result is False.
                AddHistoryLogEntryFilterRule(59151, CStr(Keep), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reevaluate, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return Keep
    End Function
#End Region

End Class
