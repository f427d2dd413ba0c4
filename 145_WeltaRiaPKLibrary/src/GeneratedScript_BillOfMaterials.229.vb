' Computes the string value of bill-of-materials instructions for one window, with one private
' function per instruction case; each takes the source window, the assembly ID and the instruction
' ID, and returns a string. Most cases set a fixed text inside a group whose condition is the
' constant True, so they return that text on every call. Two cases read another instruction of the
' current assembly, one picks a language code from a cached custom condition, one appends a suffix
' when a hardware answer matches, and one passes its value through a chain of helpers keyed on
' series and frame answer. Each time a value is set or appended, a history log entry is written
' with the value, the assembly ID and the instruction ID, so the log follows the order in which
' the result was built. The Case1013 helpers pass the running result along as rc and hand it back
' either replaced or unchanged.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "2000 Methods"

    ''' <summary>
    ''' Returns whatever GetOtherAssemblyInstructionValue yields for the key "KVAL.7.156.10" in the
    ''' current assembly, then logs the call as a virtual function rule. No answer or property of
    ''' the window changes which key is used.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case342(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        ' This empty string is returned only when no rule group assigns result. Here the single
        ' group always runs, so the looked-up value always replaces it, even when that value is
        ' itself empty.
        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        ' Both the wrapping and the grille app are read from the window before any rule runs, so a
        ' Nothing SourceWindow raises a NullReferenceException here.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' The rule object bundles the window, wrapping and grille app. The cases that test answers
        ' set its main properties and pass it to CSRuleVariableValue, while constant cases only
        ' build it.
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty
        ' The attributes carry the source window and assembly ID, which gives the lookup below the
        ' context it needs to find the other instruction.
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'STY Custom Load Use
        If (True) Then
            ' The lookup is scoped by the text "Current Assembly" and the key. Its return value
            ' passes through to result without trimming or checking.
            tempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "KVAL.7.156.10")

            result = tempValue

            ' The last two arguments repeat the function name and the exact argument array used in
            ' the lookup, so the history shows how the value was obtained. If the key in the
            ' lookup changes, this array has to change with it or the log will name the wrong key.
            AddHistoryLogEntryVirtualFunctionRule(59069, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.7.156.10"})
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Same shape as Case342, but reads the key "KVAL.8.166.10" and logs under 10591.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case343(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'STY Custom Load Use
        If (True) Then
            ' The key differs from Case342 only in its middle parts. The returned value is used
            ' exactly as it comes back.
            tempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "KVAL.8.166.10")

            result = tempValue

            ' Keep this argument array in step with the key passed in the lookup above.
            AddHistoryLogEntryVirtualFunctionRule(10591, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.8.166.10"})
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Always returns the text "0" and writes one standard-value log entry under 10592.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case345(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' tempValue holds the group's value before it is copied into result. In the constant cases
        ' the two are always equal when the function returns.
        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            ' Because the condition is the constant True, this assignment runs on every call, and
            ' nothing read from the window can change the result.
            tempValue = "0"

            result = tempValue

            ' The standard-value log receives both the result and the literal rule value. Both are
            ' "0" here, so a log reader sees the same text twice.
            AddHistoryLogEntryStandardValueRule(10592, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call, the same as Case345. The only difference is the first log
    ''' argument, 10593.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case346(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            ' The first log argument differs for each case in this block: cases 343 and 345
            ' through 354, then 329 through 334, use consecutive values from 10591 to 10607.
            AddHistoryLogEntryStandardValueRule(10593, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the text "0." with a trailing period, unlike the neighboring cases that return "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case347(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Value for QV3 Hinge Prep Quantity
        If (True) Then
            ' The period is part of the string, so a text comparison against "0" does not match
            ' this value.
            tempValue = "0."

            result = tempValue

            ' The log records "0." as well, so the history matches the returned text character for
            ' character.
            AddHistoryLogEntryStandardValueRule(10594, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0.")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10595.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case348(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            ' Only this first log argument tells this case's history entry apart from the other
            ' "0" cases.
            AddHistoryLogEntryStandardValueRule(10595, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10596. The window, wrapping and grille app are
    ''' read but do not affect the value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case349(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10596, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10597.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case350(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10597, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10598.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case351(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10598, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10599.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case352(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10599, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10600.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case353(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10600, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "0" on every call and logs it under 10601, the last of the "0" cases in this run.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case354(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10601, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the fixed text "CUT" on every call and logs it under 10602.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case329(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            ' The upper-case text is returned exactly as written, so any caller matching it must
            ' use the same case.
            tempValue = "CUT"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10602, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "CUT")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the fixed text "4TH NOBLE" on every call and logs it under 10603. Case334 returns
    ''' the same text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case330(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "4TH NOBLE"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10603, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "4TH NOBLE")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the digit "4" as text on every call and logs it under 10604.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case331(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "4"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10604, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "4")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the digit "5" as text on every call and logs it under 10605.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case332(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "5"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10605, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "5")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns the digit "1" as text on every call and logs it under 10606.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case333(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "1"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10606, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "1")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "4TH NOBLE", the same text as Case330, but logs it under its own number 10607, so
    ''' the two cases stay apart in the history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case334(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty

        'STY Standard Use
        If (True) Then
            tempValue = "4TH NOBLE"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(10607, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "4TH NOBLE")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        Return result
    End Function

    ''' <summary>
    ''' Returns "FR" when the custom condition IsClientFrench holds for this window and assembly,
    ''' and "EN" otherwise. The condition result is cached in the window-info object so that both
    ''' groups test the same answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case805(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty
        ' The window-info object pairs CF_IsClientFrench with the flag CFNotSet_IsClientFrench.
        ' While the flag is True, the cached value has not been filled yet.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV805(oWindow)
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '  "FR" is French and  "EN" is English. 
        If (winProps.CFNotSet_IsClientFrench) Then
            ' CustomCondition runs only when the cache is unfilled. It receives a parameter built
            ' from the same attributes, and its Boolean result is stored for the second group.
            winProps.CF_IsClientFrench = CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
            ' Clearing the flag marks the cache as filled. Without this line, the guard before the
            ' second group would evaluate the condition a second time.
            winProps.CFNotSet_IsClientFrench = False
        End If
        ' When the cached condition is True, result becomes "FR" and one log entry is written
        ' under 68604.
        If (winProps.CF_IsClientFrench) Then
            tempValue = "FR"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(68604, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "FR")
        End If 'GUARD: Custom conditional check for Window property Is Client Preference French is checked

        ' This guard repeats the one before the first group. After the first group has filled the
        ' cache, it is False and the condition is not evaluated again.
        If (winProps.CFNotSet_IsClientFrench) Then
            winProps.CF_IsClientFrench = CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsClientFrench = False
        End If
        ' This test is the negation of the first group's test on the same cached value, so exactly
        ' one of the two groups runs. For example, if the condition returns False, the first group
        ' is skipped and the call returns "EN" with a single log entry under 68605.
        If (Not winProps.CF_IsClientFrench) Then
            tempValue = "EN"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(68605, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "EN")
        End If 'GUARD: Custom conditional check for Window property Is Client Preference French is not checked

        Return result
    End Function

    ''' <summary>
    ''' Returns "Latch Prep.", or "Latch Prep.-L40" when the hardware answer equals "Level 40
    ''' Security Package".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case552(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty
        ' The window-info object supplies the hardware answer that the second group tests.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV552(oWindow)

        'STY Standard Use
        If (True) Then
            ' The base text is set on every call, before the optional suffix is considered.
            tempValue = "Latch Prep."

            result = tempValue

            AddHistoryLogEntryStandardValueRule(45487, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "Latch Prep.")
        End If 'GUARD: End of Rule Group: Rule Group 1 

        ' The rule's main properties are set before the answer is read. The first argument, 54269,
        ' is the same number used in this group's log entry, and the third matches the case
        ' number, 552.
        oRule.SetMainProperties(54269, 0, 552, 0, 0, 0)
        ' The answer returned by CSRuleVariableValue must equal the whole text "Level 40 Security
        ' Package". Any other answer, including an empty one, leaves the result as "Latch Prep.".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.Standard, winProps.QV2_Hardware_Level40SecurityPackageAnswer, RuleSections.None, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package") Then
            tempValue = "-L40"

            ' &= appends instead of replacing: "Latch Prep." followed by "-L40" gives "Latch
            ' Prep.-L40". Moving this group above the first would lose the suffix, because the
            ' first group overwrites result.
            result &= tempValue

            ' The log records the full result "Latch Prep.-L40" as the value and only "-L40" as
            ' the rule literal, unlike the earlier entries where the two match.
            AddHistoryLogEntryStandardValueRule(54269, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "-L40")
        End If 'GUARD: Answer Equals Value

        Return result
    End Function

    ''' <summary>
    ''' Starts from "0" and, for frame answers other than "Nail Fin Only", "None" or "Unanswered",
    ''' passes that value through the series and wood checks of the Case1013 helpers, which may
    ''' replace it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013(ByVal SourceWindow As AWindow _
                                                       , ByVal AssemblyID As Integer _
                                                       , ByVal InstructionID As Integer _
                                                       ) As String

        Dim result As String = String.Empty

        'place code here
        '   use oGrilleApp.Panels.Item(PanelIndex).Tier(TierIndex).Pieces.Item(PieceIndex)
        '   to compare piece information
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim tempValue As String = String.Empty
        ' The window-info object provides both the frame answer and the series ID used by the
        ' helpers, and it is passed down the whole chain.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1013(oWindow)
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'STY Standard Use
        If (True) Then
            ' This "0" is what the function returns whenever group 2 does not apply or the helpers
            ' hand rc back unchanged.
            tempValue = "0"

            result = tempValue

            AddHistoryLogEntryStandardValueRule(76293, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueRuleType, BomHistoryTargets.Value, "0")
        End If 'GUARD: End of Rule Group: Rule Group 1 


        ' The rule is set to 76673 before the answer is read, which matches the suffix of the
        ' helper called below.
        oRule.SetMainProperties(76673, 0, 0, 0, 0, 0)
        ' All three inequality tests must pass, and each one fetches the answer again. For
        ' example, the answer "Nail Fin Only" fails the first test, AndAlso skips the rest, and
        ' the call returns "0".
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) <> "Nail Fin Only") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) <> "None") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) <> "Unanswered")) Then
            ' The current result is passed in as rc so that the helper can return it unchanged
            ' when its own tests fail.
            result = GetWindowInstructionValue_Case1013_R76673(AssemblyID, InstructionID, result, oRule, winProps, oAttributes) 
        End If 'GUARD: End of Rule Group: Rule Group 2 

        Return result
    End Function

    ''' <summary>
    ''' Sends rc on to R76671 only for the listed series IDs, and otherwise returns rc exactly as it
    ''' was received.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013_R76673(ByVal AssemblyID as Integer, ByVal InstructionID as Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) as String 
        ' All nine listed series IDs, 5, 4, 2, 19, 6, 21, 22, 23 and 24, go to the same helper.
        ' Any other ID matches no Case, so a series ID of 3, for example, returns rc unchanged,
        ' which is "0" when called from Case1013.
        Select Case winProps.iSeriesID 'GUARD: Series Scope.
            Case 5
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 4
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 2
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 19
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 6
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 21
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 22
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 23
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
            Case 24
                rc = GetWindowInstructionValue_Case1013_R76671(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
        End Select 'GUARD: Series Scope.
        ' Returns the helper's result for the listed series, or the incoming rc for any other
        ' series.
        Return rc
    End Function

    ''' <summary>
    ''' Chooses between two follow-up helpers depending on whether the frame answer contains the
    ''' text "wood", ignoring case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013_R76671(ByVal AssemblyID as Integer, ByVal InstructionID as Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) as String 
        ' The rule is set to 76631 before group 1 reads the answer, and it is set again before
        ' group 2.
        oRule.SetMainProperties(76631, 0, 0, 0, 0, 0)
        ' The empty check comes first, and OrElse stops on an empty or Nothing answer, so IndexOf
        ' is never called on it. IndexOf with InvariantCultureIgnoreCase finds "Wood" or "WOOD" as
        ' well; for example, "Wood Brickmould" gives index 0, so this group is skipped.
        If ((String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")))) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")).IndexOf("wood", System.StringComparison.InvariantCultureIgnoreCase) < 0)) Then
            ' Group 1's helper receives rc and may replace it before group 2 is tested.
            rc = GetWindowInstructionValue_Case1013_R76631(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
        End If 'GUARD: Rule Group 1
        ' The rule is reset to 76643 so that group 2's answer lookups run with that setting
        ' instead of 76631.
        oRule.SetMainProperties(76643, 0, 0, 0, 0, 0)
        ' This is the mirror of group 1: the answer must be non-empty and contain "wood". When
        ' both lookups return the same text, exactly one of the two groups runs.
        If ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Standard, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")).IndexOf("wood", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
            ' rc here is whatever group 1 produced, or the incoming value if group 1 did not run.
            rc = GetWindowInstructionValue_Case1013_R76643(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes) 
        End If 'GUARD: Rule Group 2
        ' Returns the value left by whichever group ran, or the incoming rc if neither did.
        Return rc
    End Function

#End Region

End Class 'GeneratedScript_BillOfMaterials
