' Decides whether a bill-of-materials instruction is kept for a window's assembly, using three
' filtering routines that return True to keep it and False to drop it. Each routine builds a fresh
' property object from the window. It then checks a fixed series of rules against question
' answers, product type, the assembly ID and named custom conditions, and logs a history entry for
' every rule that matches. Custom conditions are evaluated lazily through CustomCondition and
' cached on the property object behind a NotSet flag, so each is computed at most once per call.
' The result starts True and is never set back to True once a rule has made it False.
Imports System.Math
Imports ZALDETIA.Framework.DataInterfaces
Imports ZALDETIA.Framework.BusinessObjects
Imports WeltaRia.BuiltinParamTypes
Imports WeltaRia.DataInterfaces

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the instruction unless one of seven rules matches: a product and screen rule, a
    ''' screen-count rule for assemblies 15 and 16, four swing-orientation rules, and a rule for
    ''' assemblies 49 and 166. Every rule is evaluated even after an earlier one has set the result
    ''' to False, so one call can add several history entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case526(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim CurrentWindow As WeltaRia.AWindow
        Dim ReturnControl As Boolean = True
        CurrentWindow = SourceWindow
        Dim Cond As Boolean
        ' The property object is created on each call, so cached custom-condition results live
        ' only for this call and are shared by all of its rules.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIE526(CurrentWindow)
        ' Rule 43466 drops the instruction for curtain-wall or door products. For any other
        ' product it drops the instruction when the screen answer is none of the four listed
        ' values. For example, a product of another type with the answer "Two Screens" passes this
        ' rule.
        Cond = (winProps.iPType = WeltaRia.ProductTypes.CurtainWall)
        If Not Cond Then
            Cond = (winProps.iPType = WeltaRia.ProductTypes.Door)
        End If
        If Not Cond Then
            Cond = Not (winProps.QV2_Screen_ScreenOptionAnswer = "One Screen")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "One Sliding Screen")
        End If
        ' The second argument is always "False" here because ReturnControl was just set. The two
        ' -1 arguments are the same for every rule in this file.
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(43466, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 44652 is an OR over eight alternatives, and each "If Not Cond" block is tried only
        ' when all earlier ones failed. Every alternative requires the screen answer to be neither
        ' "Two Screens" nor "Two Sliding Screens". It also requires assembly 15 or 16 and one or
        ' two custom conditions that are True.
        Cond = (AssemblyID = 15) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
        Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
        If Cond Then
            ' Lazy cache: the custom condition is called only after this alternative's assembly
            ' and screen test has passed. Clearing the NotSet flag lets any later rule that names
            ' the same condition reuse the stored value instead of calling CustomCondition again.
            If winProps.CFNotSet_A11I519Cf Then
                winProps.CF_A11I519Cf = Me.CustomCondition("A11I519Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Cf = False
            End If
            Cond = winProps.CF_A11I519Cf
        End If
        ' Same assembly-15 test as the first alternative, but checked against A11I519Csa. It is
        ' reached only when the first alternative did not match.
        If Not Cond Then
            Cond = (AssemblyID = 15) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I519Csa Then
                    winProps.CF_A11I519Csa = Me.CustomCondition("A11I519Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I519Csa = False
                End If
                Cond = winProps.CF_A11I519Csa
            End If
        End If
        If Not Cond Then
            ' The six assembly-16 alternatives each pair two conditions that must both be True.
            ' A11I517C2 pairs with A11I520Cf or A11I520Csa, A11I517C3 with A11I521Cf or
            ' A11I521Csa, and A11I517C4 with A11I522Cf or A11I522Csa.
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = Me.CustomCondition("A11I517C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                Cond = winProps.CF_A11I517C2
            End If
            ' Cond is still False here when the assembly or screen test failed. So the second
            ' condition of a pair is evaluated only when the first one held.
            If Cond Then
                If winProps.CFNotSet_A11I520Cf Then
                    winProps.CF_A11I520Cf = Me.CustomCondition("A11I520Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I520Cf = False
                End If
                Cond = winProps.CF_A11I520Cf
            End If
        End If
        ' A11I517C2 is usually already cached by the previous alternative, so only A11I520Csa may
        ' cause a new CustomCondition call here.
        If Not Cond Then
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = Me.CustomCondition("A11I517C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                Cond = winProps.CF_A11I517C2
            End If
            If Cond Then
                If winProps.CFNotSet_A11I520Csa Then
                    winProps.CF_A11I520Csa = Me.CustomCondition("A11I520Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I520Csa = False
                End If
                Cond = winProps.CF_A11I520Csa
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                Cond = winProps.CF_A11I517C3
            End If
            If Cond Then
                If winProps.CFNotSet_A11I521Cf Then
                    winProps.CF_A11I521Cf = Me.CustomCondition("A11I521Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I521Cf = False
                End If
                Cond = winProps.CF_A11I521Cf
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                Cond = winProps.CF_A11I517C3
            End If
            If Cond Then
                If winProps.CFNotSet_A11I521Csa Then
                    winProps.CF_A11I521Csa = Me.CustomCondition("A11I521Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I521Csa = False
                End If
                Cond = winProps.CF_A11I521Csa
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                Cond = winProps.CF_A11I517C4
            End If
            If Cond Then
                If winProps.CFNotSet_A11I522Cf Then
                    winProps.CF_A11I522Cf = Me.CustomCondition("A11I522Cf", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I522Cf = False
                End If
                Cond = winProps.CF_A11I522Cf
            End If
        End If
        ' Last alternative; if it also fails, Cond stays False and rule 44652 does not apply.
        If Not Cond Then
            Cond = (AssemblyID = 16) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens")
            Cond = Cond AndAlso (winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens")
            If Cond Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                Cond = winProps.CF_A11I517C4
            End If
            If Cond Then
                If winProps.CFNotSet_A11I522Csa Then
                    winProps.CF_A11I522Csa = Me.CustomCondition("A11I522Csa", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I522Csa = False
                End If
                Cond = winProps.CF_A11I522Csa
            End If
        End If
        ' Example: assembly 16 with answer "One Screen", where A11I517C2 is False, A11I517C3 is
        ' True, A11I521Cf is False and A11I521Csa is True. The first five alternatives fail and
        ' the sixth matches, so the instruction is dropped under rule 44652.
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(44652, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 57649 drops assemblies 29 and 164 when the swing answer is "Inswing" and A11I546C1
        ' is False. Unlike rule 44652 the custom condition is negated, so a True result keeps the
        ' instruction.
        Cond = (AssemblyID = 29) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
        If Cond Then
            If winProps.CFNotSet_A11I546C1 Then
                winProps.CF_A11I546C1 = Me.CustomCondition("A11I546C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I546C1 = False
            End If
            Cond = Not winProps.CF_A11I546C1
        End If
        ' Reached when the assembly is not 29, or when it is 29 but A11I546C1 is True. In the
        ' second case the 164 test fails and the cached value is not needed.
        If Not Cond Then
            Cond = (AssemblyID = 164) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
            If Cond Then
                If winProps.CFNotSet_A11I546C1 Then
                    winProps.CF_A11I546C1 = Me.CustomCondition("A11I546C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I546C1 = False
                End If
                Cond = Not winProps.CF_A11I546C1
            End If
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57649, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 57652 mirrors 57649 for "Outswing", checked against A11I546C2.
        Cond = (AssemblyID = 29) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
        If Cond Then
            If winProps.CFNotSet_A11I546C2 Then
                winProps.CF_A11I546C2 = Me.CustomCondition("A11I546C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I546C2 = False
            End If
            Cond = Not winProps.CF_A11I546C2
        End If
        If Not Cond Then
            Cond = (AssemblyID = 164) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
            If Cond Then
                If winProps.CFNotSet_A11I546C2 Then
                    winProps.CF_A11I546C2 = Me.CustomCondition("A11I546C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I546C2 = False
                End If
                Cond = Not winProps.CF_A11I546C2
            End If
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57652, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 57651 covers assemblies 48 and 165, with the conditions swapped relative to 29 and
        ' 164: "Inswing" is checked against A11I546C2. Example: assembly 165 with "Inswing" and
        ' A11I546C2 False is dropped under 57651.
        Cond = (AssemblyID = 48) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
        If Cond Then
            If winProps.CFNotSet_A11I546C2 Then
                winProps.CF_A11I546C2 = Me.CustomCondition("A11I546C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I546C2 = False
            End If
            Cond = Not winProps.CF_A11I546C2
        End If
        If Not Cond Then
            Cond = (AssemblyID = 165) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
            If Cond Then
                If winProps.CFNotSet_A11I546C2 Then
                    winProps.CF_A11I546C2 = Me.CustomCondition("A11I546C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I546C2 = False
                End If
                Cond = Not winProps.CF_A11I546C2
            End If
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57651, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 57650 completes the swap: assemblies 48 and 165 with "Outswing" are dropped when
        ' A11I546C1 is False.
        Cond = (AssemblyID = 48) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
        If Cond Then
            If winProps.CFNotSet_A11I546C1 Then
                winProps.CF_A11I546C1 = Me.CustomCondition("A11I546C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I546C1 = False
            End If
            Cond = Not winProps.CF_A11I546C1
        End If
        If Not Cond Then
            Cond = (AssemblyID = 165) AndAlso (winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
            If Cond Then
                If winProps.CFNotSet_A11I546C1 Then
                    winProps.CF_A11I546C1 = Me.CustomCondition("A11I546C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I546C1 = False
                End If
                Cond = Not winProps.CF_A11I546C1
            End If
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57650, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 57653 ignores the swing answer: assemblies 49 and 166 are dropped whenever
        ' A11I546C3 is False.
        Cond = (AssemblyID = 49)
        If Cond Then
            If winProps.CFNotSet_A11I546C3 Then
                winProps.CF_A11I546C3 = Me.CustomCondition("A11I546C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I546C3 = False
            End If
            Cond = Not winProps.CF_A11I546C3
        End If
        If Not Cond Then
            Cond = (AssemblyID = 166)
            If Cond Then
                If winProps.CFNotSet_A11I546C3 Then
                    winProps.CF_A11I546C3 = Me.CustomCondition("A11I546C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I546C3 = False
                End If
                Cond = Not winProps.CF_A11I546C3
            End If
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57653, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' ReturnControl starts True and is only ever assigned False, so the routine returns True
        ' exactly when no rule matched.
        Return ReturnControl
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the hardware type answer equals "Bored Active and
    ''' Semi-Active". Any other answer drops it under rule 57309, whatever the assembly ID.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case670(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim CurrentWindow As WeltaRia.AWindow
        Dim ReturnControl As Boolean = True
        CurrentWindow = SourceWindow
        Dim Cond As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIE670(CurrentWindow)
        Cond = Not (winProps.QV2_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active")
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57309, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        Return ReturnControl
    End Function

    ''' <summary>
    ''' Applies seven rules in order: two custom-condition rules for assemblies 15 and 16, three
    ''' hardware-answer rules, a helper rule for six assemblies, and a curtain-wall rule. As in the
    ''' 526 routine, every rule runs even after an earlier match, and each match adds its own
    ''' history entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case430(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim CurrentWindow As WeltaRia.AWindow
        Dim ReturnControl As Boolean = True
        CurrentWindow = SourceWindow
        Dim Cond As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIE430(CurrentWindow)
        ' Rule 43723 drops assembly 15 when A11I519Crt is False. For any other assembly Cond is
        ' False, and no custom condition is evaluated.
        Cond = (AssemblyID = 15)
        If Cond Then
            If winProps.CFNotSet_A11I519Crt Then
                winProps.CF_A11I519Crt = Me.CustomCondition("A11I519Crt", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Crt = False
            End If
            Cond = Not winProps.CF_A11I519Crt
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(43723, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 43741 is an OR over four pairs for assembly 16: A11I517C1 with A11I519Clt,
        ' A11I517C2 with A11I520Clt, A11I517C3 with A11I521Clt, and A11I517C4 with A11I522Clt. In
        ' each pair the first condition must be True and the second False. The second is evaluated
        ' only when the first holds.
        Cond = (AssemblyID = 16)
        If Cond Then
            If winProps.CFNotSet_A11I517C1 Then
                winProps.CF_A11I517C1 = Me.CustomCondition("A11I517C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I517C1 = False
            End If
            Cond = winProps.CF_A11I517C1
        End If
        If Cond Then
            If winProps.CFNotSet_A11I519Clt Then
                winProps.CF_A11I519Clt = Me.CustomCondition("A11I519Clt", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Clt = False
            End If
            Cond = Not winProps.CF_A11I519Clt
        End If
        ' Reached either because the assembly is not 16 or because the previous pair failed.
        ' Repeating the assembly test means other assemblies make no custom-condition calls at
        ' all.
        If Not Cond Then
            Cond = (AssemblyID = 16)
            If Cond Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = Me.CustomCondition("A11I517C2", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                Cond = winProps.CF_A11I517C2
            End If
            If Cond Then
                If winProps.CFNotSet_A11I520Clt Then
                    winProps.CF_A11I520Clt = Me.CustomCondition("A11I520Clt", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I520Clt = False
                End If
                Cond = Not winProps.CF_A11I520Clt
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 16)
            If Cond Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                Cond = winProps.CF_A11I517C3
            End If
            If Cond Then
                If winProps.CFNotSet_A11I521Clt Then
                    winProps.CF_A11I521Clt = Me.CustomCondition("A11I521Clt", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I521Clt = False
                End If
                Cond = Not winProps.CF_A11I521Clt
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 16)
            If Cond Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                Cond = winProps.CF_A11I517C4
            End If
            If Cond Then
                If winProps.CFNotSet_A11I522Clt Then
                    winProps.CF_A11I522Clt = Me.CustomCondition("A11I522Clt", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I522Clt = False
                End If
                Cond = Not winProps.CF_A11I522Clt
            End If
        End If
        ' Example: assembly 16 where A11I517C1 is True but A11I519Clt is also True fails the first
        ' pair. If A11I517C2 is True and A11I520Clt is False, the second pair matches and rule
        ' 43741 drops the instruction.
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(43741, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 24884 drops the instruction unless the Level 40 answer is "Level 40 Security
        ' Package" or the strike answer is "Security plate". Example: any other Level 40 answer
        ' combined with strike "Security plate" makes Cond False, so this rule keeps the
        ' instruction.
        Cond = Not (winProps.QV2_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package")
        Cond = Cond AndAlso (winProps.QV3_Hardware_StrikeOptionAnswer <> "Security plate")
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(24884, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 44772 drops the instruction when the QV4 hardware type is any of the four listed
        ' answers. None of the hardware-answer rules look at the assembly ID.
        Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "No Lock Bore")
        End If
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(44772, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Rule 44798 tests the same four answers, plus a deadbolt diameter of "None" or the listed
        ' no-deadbolt bore requirement. So every instruction dropped by 44772 is logged a second
        ' time under 44798.
        Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "No Lock Bore")
        End If
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If
        If Not Cond Then
            Cond = (winProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If
        If Not Cond Then
            Cond = (winProps.QV5_Hardware_DeadboltdiameterAnswer = "None")
        End If
        If Not Cond Then
            Cond = (winProps.QV6_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(44798, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' Selects the same six assembly IDs that the swing and A11I546 rules in the 526 routine
        ' test. Here they share one rule that is kept in the helper.
        Cond = (AssemblyID = 29)
        If Not Cond Then
            Cond = (AssemblyID = 48)
        End If
        If Not Cond Then
            Cond = (AssemblyID = 49)
        End If
        If Not Cond Then
            Cond = (AssemblyID = 164)
        End If
        If Not Cond Then
            Cond = (AssemblyID = 165)
        End If
        If Not Cond Then
            Cond = (AssemblyID = 166)
        End If
        If Cond Then
            ' The current result is passed in and handed back, so a False set by an earlier rule
            ' survives the call. The property object is passed too, so the helper reads the same
            ' custom-condition cache flags.
            ReturnControl = Me.CSAssemblyInstructionFiltering_Case430_R66021(SourceWindow, AssemblyID, InstructionID, ReturnControl, winProps)
        End If
        ' Rule 57805 drops every instruction for curtain-wall products, regardless of assembly or
        ' answers.
        Cond = (winProps.iPType = WeltaRia.ProductTypes.CurtainWall)
        If Cond Then
            ReturnControl = False
            Me.AddHistoryLogEntryFilterRule(57805, CStr(ReturnControl), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        Return ReturnControl
    End Function

    ''' <summary>
    ''' Holds rule 57581 for the assemblies chosen by the caller: it drops the instruction only when
    ''' both AcI532Cstkw and AcI532Cwstk are False. It never sets rc to True, so a False result from
    ''' an earlier rule is returned as received.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case430_R66021(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIE430) As Boolean
        ' Same lazy caching as in the caller: the condition is computed only if no earlier rule on
        ' this property object has already stored it.
        If winProps.CFNotSet_AcI532Cstkw Then
            winProps.CF_AcI532Cstkw = Me.CustomCondition("AcI532Cstkw", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Cstkw = False
        End If
        ' If AcI532Cstkw is True the rule cannot match, so AcI532Cwstk is never evaluated.
        ' Example: Cstkw False and Cwstk True leaves Cond False, and rc is returned unchanged.
        Dim Cond As Boolean = Not winProps.CF_AcI532Cstkw
        If Cond Then
            If winProps.CFNotSet_AcI532Cwstk Then
                winProps.CF_AcI532Cwstk = Me.CustomCondition("AcI532Cwstk", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwstk = False
            End If
            Cond = Not winProps.CF_AcI532Cwstk
        End If
        If Cond Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57581, CStr(rc), AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.WasFilteredOutByFilteringScript, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
        End If
        ' rc is a ByVal Boolean, so the new result reaches the caller only through this return
        ' value.
        Return rc
    End Function

End Class
