' Decides, for each assembly instruction, whether it takes part in a bill-of-materials calculation
' for a given source window, with one private function per case. Each function wraps the window in
' its own window-info object and evaluates one or more named custom conditions through
' CustomCondition. When a required condition is false, it excludes the instruction and writes a
' history entry marked ExcludedByFilter for the Instruction target, tagged with a rule number
' specific to that check. Condition results are cached on the window-info object as a CF_ value
' guarded by a CFNotSet_ flag, and the shown code only ever lowers that flag, never raises it.
' Each function returns True unless at least one of its rules excluded the instruction.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface.AccessTypes
Imports WeltaRia.AWindowsInterface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface
Imports TorlaLix.ZALDETIA
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Generated Code "

    ''' <summary>
    ''' Keeps the instruction unless custom condition ICAP136 is false for this window, in which
    ''' case it returns False and logs rule 58626. For example, if CustomCondition yields True,
    ''' UseInstruction stays True and nothing is logged; if it yields False, exactly one history
    ''' entry is added and the caller receives False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case156(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        ' A fresh window-info object is built from SourceWindow on every call, and every
        ' leading-dot member in this With block reads or writes that object.
        With New WindowInfo_WNAIE156(SourceWindow)
            ' The flag guards lazy evaluation: CF_ICAP136 only holds a real result once the flag
            ' has been lowered, so it has to be filled here before the test below reads it.
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                ' The flag is lowered after the result is stored, so a later read on the same
                ' object reuses the stored value instead of calling CustomCondition again.
                .CFNotSet_ICAP136 = False
            End If
            ' The condition describes when to keep the instruction, so exclusion happens on its
            ' negation.
            If Not .CF_ICAP136 Then
                UseInstruction = False
                ' UseInstruction is already False when it is passed, so the entry records the
                ' final decision together with the rule number, the assembly and instruction IDs,
                ' and -1 in the two positions before the action and target.
                AddHistoryLogEntryFilterRule(58626, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        ' True here means no rule fired, because the variable only ever moves from True to False.
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Same single-condition filter as Case156, but over the WNAIE157 window info: excludes when
    ''' ICAP136 is false and logs rule 58627.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case157(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE157(SourceWindow)
            ' The cached ICAP136 fields belong to the WNAIE157 type, so they are separate members
            ' from those used in Case156, even though the condition key passed to CustomCondition
            ' is the same.
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58627, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE159 window info and logs rule
    ''' 58628. Otherwise it returns True without touching the history.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case159(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE159(SourceWindow)
            ' Evaluates ICAP136 at most once per flag, storing the result before it is read.
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58628, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE160 window info and logs rule
    ''' 58629.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case160(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE160(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            ' A single failed condition is enough to return False. There is no other rule in this
            ' case.
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58629, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE158 window info and logs rule
    ''' 58630. The rule number is the one passed below, not one derived from the case number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case158(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE158(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58630, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE161 window info and logs rule
    ''' 58631.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case161(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE161(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            ' With a False condition, the history receives exactly one ExcludedByFilter entry for
            ' this instruction.
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58631, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE137 window info and logs rule
    ''' 58632.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case137(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE137(SourceWindow)
            ' Lazy fill of CF_ICAP136: skipped when the flag is already lowered, in which case the
            ' stored value is used as is.
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58632, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE138 window info and logs rule
    ''' 58633.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case138(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE138(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58633, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE139 window info and logs rule
    ''' 58634.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case139(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE139(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58634, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE140 window info and logs rule
    ''' 58635.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case140(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE140(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58635, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE141 window info and logs rule
    ''' 58636.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case141(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE141(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58636, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP136 is false on the WNAIE142 window info and logs rule
    ''' 58637.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case142(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE142(SourceWindow)
            If .CFNotSet_ICAP136 Then
                .CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP136 = False
            End If
            ' The result is True only when ICAP136 holds. A False result always comes with the
            ' history entry written just below.
            If Not .CF_ICAP136 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58637, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Applies three independent exclusion rules in sequence, and each one can clear UseInstruction
    ''' and add its own log entry, so one call can write up to three entries. Rule 58638 excludes
    ''' when all of A11I596C1 to C4 are false, rule 58857 when ICAP48 is false, and rule 61465
    ''' unless both the door-panel and sidelite style answers equal "Executive Panel". The function
    ''' returns False if any of the three rules fired.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case162(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE162(SourceWindow)
            ' The four A11I596 conditions form an OR chain that is evaluated lazily: each later
            ' condition is computed only when all earlier ones came out false, so the first True
            ' result stops any further CustomCondition calls in the chain.
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            If Not .CF_A11I596C1 Then
                ' C2 is filled in only when C1 is false. When C1 is true, CF_A11I596C2 can stay
                ' unfilled, and the tests below never read it because they short-circuit on Not
                ' CF_A11I596C1 first.
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
            End If
            ' AndAlso rather than And is required here, because it keeps flags that may not have
            ' been evaluated from being read. For example, with C1 False and C2 True, the C3
            ' evaluation is skipped.
            If Not .CF_A11I596C1 AndAlso Not .CF_A11I596C2 Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
            End If
            ' The same guard is extended to C3, so C4 is evaluated only when C1, C2 and C3 are all
            ' false.
            If Not .CF_A11I596C1 AndAlso Not .CF_A11I596C2 AndAlso Not .CF_A11I596C3 Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
            End If
            ' Exclusion needs all four conditions to be false. For example, C1 False, C2 False and
            ' C3 True leaves UseInstruction unchanged, and C4 is never evaluated.
            If Not .CF_A11I596C1 AndAlso Not .CF_A11I596C2 AndAlso Not .CF_A11I596C3 AndAlso Not .CF_A11I596C4 Then
                UseInstruction = False
                ' Logged under rule 58638. Later rules still run after this, so the instruction
                ' can collect more exclusion entries.
                AddHistoryLogEntryFilterRule(58638, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
            ' ICAP48 is checked whatever the previous outcome, so an instruction already excluded
            ' by rule 58638 is logged again under 58857 if ICAP48 is also false.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' Setting UseInstruction to False again is harmless, because no step here sets it back
            ' to True.
            If Not .CF_ICAP48 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(58857, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
            ' OrElse excludes when either answer differs from "Executive Panel". For example, a
            ' door answer of "Executive Panel" with any other sidelite answer still excludes, and
            ' only both being equal keeps the instruction. Both answers are read from the
            ' window-info object, not from CustomCondition.
            If .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" OrElse .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel" Then
                UseInstruction = False
                ' Logged under rule 61465, which is the third possible entry for the same
                ' instruction in one call.
                AddHistoryLogEntryFilterRule(61465, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        ' False when at least one of rules 58638, 58857 and 61465 fired, and True only when all
        ' three passed.
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Single-condition filter keyed on ICAP162 rather than ICAP136: excludes the instruction when
    ''' ICAP162 is false on the WNAIE169 window info and logs rule 59157.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case169(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE169(SourceWindow)
            ' Evaluates ICAP162 only while its NotSet flag is raised, then lowers the flag so the
            ' stored result is reused on this object.
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59157, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE171 window info and logs rule
    ''' 59158.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case171(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE171(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59158, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE170 window info and logs rule
    ''' 59159.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case170(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE170(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59159, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE172 window info and logs rule
    ''' 59160.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case172(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE172(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            ' The condition result alone decides the outcome. No answer values are compared in
            ' this case.
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59160, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE173 window info and logs rule
    ''' 59161.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case173(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE173(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59161, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE174 window info and logs rule
    ''' 59162.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case174(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE174(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59162, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE175 window info and logs rule
    ''' 59163.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case175(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE175(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59163, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE176 window info and logs rule
    ''' 59164.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case176(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE176(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59164, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE177 window info and logs rule
    ''' 59267, which is the number passed below, not the next one in sequence after 59164.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case177(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE177(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                ' The history entry carries 59267, so searches of the log for this case must use
                ' that value.
                AddHistoryLogEntryFilterRule(59267, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE178 window info and logs rule
    ''' 59165.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case178(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE178(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59165, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE179 window info and logs rule
    ''' 59166.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case179(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE179(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59166, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE180 window info and logs rule
    ''' 59167.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case180(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE180(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59167, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        Return UseInstruction
    End Function
    ''' <summary>
    ''' Excludes the instruction when ICAP162 is false on the WNAIE181 window info and logs rule
    ''' 59168.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case181(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Holds whether the assembly instruction will be used in the calculation
        Dim UseInstruction As Boolean = True

        With New WindowInfo_WNAIE181(SourceWindow)
            If .CFNotSet_ICAP162 Then
                .CF_ICAP162 = CustomCondition("ICAP162", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP162 = False
            End If
            ' The condition describes when to keep the instruction, so a False result excludes it
            ' and writes one ExcludedByFilter entry for the instruction.
            If Not .CF_ICAP162 Then
                UseInstruction = False
                AddHistoryLogEntryFilterRule(59168, UseInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludedByFilter, BomHistoryTargets.Instruction)
            End If
        End With
        ' True when ICAP162 held, and False otherwise, with the matching history entry already
        ' written.
        Return UseInstruction
    End Function
#End Region

End Class
