' Supplies per-rule value functions for window assembly instructions in a bill-of-materials
' calculation. Each function returns the instruction's value as a string and records how that
' value was obtained through the inherited history-log methods. Most cases first build a BOMRule
' from the source window, its parent wrapping and its grille app, then assign a fixed literal and
' log it under a rule-specific history ID. Case 177 chains arithmetic instead: it fetches another
' instruction's value from the current assembly, subtracts a constant and then a second fetched
' value, converting between text and Single at each step. Case 281 picks between a fetched value
' and a literal using a custom condition whose result is cached on a window info object built for
' that call. Results come back as text, so in case 177 a formatted error message can be returned
' in place of a number.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia


' ***************************************************************
'  Partial Class: GeneratedScript_BillOfMaterials
'
'  Description: 
'	Apply Generated BOM functions from Paradigm Plus to perform BOM
'	calculations for the given Generated Project Set
' ***************************************************************
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Computes rule 177 as Slab Height minus 8.875 minus Noble Panel #1 Cut Out Height, reading
    ''' both heights from the current assembly through GetOtherAssemblyInstructionValue. Example:
    ''' Slab Height "100" and cut-out "30" give 100 − 8.875 = 91.125, then 91.125 − 30 = 61.125,
    ''' returned as text via SingleToString. rc is passed ByVal and is overwritten by the first
    ''' fetch, so the caller sees the result only through the return value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case177_R58590(ByVal AssemblyID As Integer, _
            ByVal InstructionID As Integer, _
            ByVal rc As String, _
            ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNAIV177, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the running result as a number; the ! suffix makes the literal a Single.
        Dim FirstValue As Single = 0.0!
        Dim SecondValueToUse As String = String.Empty
        ' 0.0 is a Double literal, and Option Strict Off lets it narrow to Single here without an
        ' explicit cast.
        Dim SecondValue As Single = 0.0

        ' The condition is the constant True, so the rule body runs on every call.
        If True Then
            'Implementation of Rule # 177
            SecondValueToUse = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Height")
            ' The fetched text becomes the starting value, and whatever rc held on entry is
            ' discarded here.
            rc = SecondValueToUse
            ' Logged before any arithmetic, so the history shows the raw fetched Slab Height under
            ' ID 58587, separate from the subtraction steps that follow.
            Me.AddHistoryLogEntryVirtualFunctionRule(58587, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slab Height"})
            ' The same variable now carries the constant subtrahend as text, so it goes through
            ' the same parse path as a fetched value.
            SecondValueToUse = "8.875"

            ' The subtraction happens only when both the running text and the subtrahend convert
            ' to Single; FirstValue is then read as the parsed running value.
            If Me.FormatAsSingle(rc, FirstValue) Then
                If Me.FormatAsSingle(SecondValueToUse, SecondValue) Then
                    FirstValue -= SecondValue
                    ' Converting back to text keeps rc a string, so the next step can parse it
                    ' again; in the example, 100 becomes 91.125 here.
                    rc = SingleToString(FirstValue)
                Else
                    ' If the subtrahend does not convert, the result is replaced by that
                    ' subtrahend text rather than keeping the earlier number.
                    rc = SecondValueToUse
                End If
            Else
                ' A non-numeric but non-empty rc, such as text returned by the lookup, passes
                ' through unchanged; only an empty one is replaced by the formatted error.
                If rc.Length = 0 Then
                    ' m_sError is filled with this step's history ID and a verb phrase, so the
                    ' message identifies which subtraction could not run.
                    rc = String.Format(m_sError, "58588", "subtract from")
                End If
            End If
            ' Logs the outcome of the first subtraction under 58588, whether rc now holds a
            ' number, the subtrahend text or an error message.
            Me.AddHistoryLogEntryStandardValueRule(58588, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "8.875")

            ' Second fetch: the cut-out height becomes the next subtrahend and is applied to the
            ' result of the first subtraction.
            SecondValueToUse = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Height")

            ' Re-parses the text produced above; if the first step left an error message, parsing
            ' fails here and the message carries through because it is not empty.
            If Me.FormatAsSingle(rc, FirstValue) Then
                If Me.FormatAsSingle(SecondValueToUse, SecondValue) Then
                    FirstValue -= SecondValue
                    ' Continuing the example, 91.125 − 30 gives 61.125.
                    rc = SingleToString(FirstValue)
                Else
                    ' A fetched cut-out height that does not convert replaces the running result.
                    rc = SecondValueToUse
                End If
            Else
                If rc.Length = 0 Then
                    ' Uses 58589 so the message points at the second subtraction rather than the
                    ' first.
                    rc = String.Format(m_sError, "58589", "subtract from")
                End If
            End If
            ' The second step is logged as a virtual function rule with its fetch arguments,
            ' because its subtrahend came from another instruction rather than from a constant.
            Me.AddHistoryLogEntryVirtualFunctionRule(58589, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Cut Out Height"})
        End If


        ' The returned text is the only channel for both numeric results and error messages, so
        ' callers cannot tell them apart by type.
        Return rc

    End Function


    ''' <summary>
    ''' Returns the fixed value "0" for rule 178 and logs it under history ID 5597. The BOMRule
    ''' built first bundles the window with its parent wrapping and grille app, the same setup used
    ''' by each fixed-value case below.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case178(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read
        ' right away and a null reference would raise NullReferenceException.
        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        ' The wrapping and grille app are taken from the window itself rather than passed in, so
        ' they match that window.
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        ' A new BOMRule is created on each call, so no rule state carries over between
        ' instructions.
        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        ' Unconditional rule block: the value does not depend on any property of the window.
        If True Then
            'Implementation of Rule # 178
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            ' Standard-value entries log the literal alongside the result, so the history holds
            ' both the configured value and what was returned; here both are "0".
            Me.AddHistoryLogEntryStandardValueRule(5597, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        ' Returns "0" as text; any numeric interpretation is left to the caller.
        Return rc

    End Function


    ''' <summary>
    ''' Same fixed-value shape as case 178, returning "0" under history ID 5598; only the rule
    ''' number and log ID differ.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case179(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 179
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            ' The two -1 arguments fill the remaining numeric slots of the log call, as in each
            ' other history entry in this class.
            Me.AddHistoryLogEntryStandardValueRule(5598, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "0." with a trailing period for rule 180, logged under 5599. The text is passed on
    ''' exactly as written and is not normalized to "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case180(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 180
            StandardWindowInstructionValue = "0."
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5599, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0.")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 181, logged under history ID 5600.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case181(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 181
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5600, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 269. Its history ID, 10434, comes from a different range than the
    ''' 5597–5601 IDs used by rules 178 to 182.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case269(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 269
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10434, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 270, logged under 10436.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case270(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 270
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10436, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 182 under 5601, the last of the consecutive IDs 5597–5601 used by
    ''' rules 178 to 182.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case182(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 182
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5601, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 183; unlike rules 178 to 182, it logs under an ID from the 104xx
    ''' range, 10439.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case183(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 183
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10439, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 271, logged under history ID 10441.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case271(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 271
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10441, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Fixed value "0" for rule 184, logged under history ID 10443.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case184(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 184
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10443, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns the word "CUT" rather than a number for rule 163, logged under 5580.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case163(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 163
            StandardWindowInstructionValue = "CUT"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5580, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "CUT")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "1STNOBLE" for rule 164 under 5581. Case 168 returns the same text but logs 5585, so
    ''' only the history ID tells the two rules apart in the log.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case164(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 164
            StandardWindowInstructionValue = "1STNOBLE"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5581, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "1STNOBLE")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "4" for rule 165, logged under 5582.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case165(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 165
            StandardWindowInstructionValue = "4"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5582, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "4")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "5" for rule 166, logged under 5583.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case166(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 166
            StandardWindowInstructionValue = "5"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5583, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "5")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "1" for rule 167, logged under 5584; rules 163 to 168 use the consecutive IDs 5580
    ''' to 5585.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case167(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 167
            StandardWindowInstructionValue = "1"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5584, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "1")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "1STNOBLE" for rule 168 under 5585, the same text that rule 164 returns.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case168(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 168
            StandardWindowInstructionValue = "1STNOBLE"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(5585, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "1STNOBLE")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns the bracketed text "[LIWorkOrderNumber]" for rule 185, history ID 10451. The
    ''' brackets and name are returned literally, and no substitution happens in this method.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case185(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 185
            StandardWindowInstructionValue = "[LIWorkOrderNumber]"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "[LIWorkOrderNumber]")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "00" for rule 278 under 10453. The two-character string is kept as it is, so it
    ''' differs from "0" as text though not as a number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case278(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 278
            StandardWindowInstructionValue = "00"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10453, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "00")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns "0" for rule 279, logged under history ID 10455.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case279(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 279
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10455, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Returns a single space for rule 280 under 10457. The value is not empty, so a Length-based
    ''' emptiness test would see one character.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case280(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty

        If True Then
            'Implementation of Rule # 280
            StandardWindowInstructionValue = " "
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(10457, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, " ")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Chooses the value for rule 281 with the custom condition ICAP223. When the condition holds,
    ''' the Bore Backset value of the current assembly is fetched and logged under 10459; otherwise
    ''' "0" is returned and logged under 59036. The condition result is cached on a
    ''' WindowInfo_WNAIV281 built for this call, so both tests read a single evaluation.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case281(ByVal SourceWindow As WeltaRia.AWindow, _
                    ByVal AssemblyID As Integer, _
                    ByVal InstructionID As Integer) As String

        Dim WindowRule As NonCS_BillOfMaterials.BOMRule
        Dim CurrentWindow As WeltaRia.AWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp
        Dim attributes As BOMLookupRoutineAttributes
        Dim rc As String = String.Empty

        CurrentWindow = SourceWindow
        CurrentWrapping = Nothing
        CurrentGrilleApp = Nothing

        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        WindowRule = New BOMRule()
        WindowRule.Window = CurrentWindow
        WindowRule.Wrapping = CurrentWrapping
        WindowRule.GrilleApp = CurrentGrilleApp

        Dim StandardWindowInstructionValue As String = String.Empty
        Dim ConditionalResult As Boolean
        ' Created fresh on each call from the window; it carries the condition cache flag and the
        ' cached value used below.
        Dim winProps As New WindowInfo_WNAIV281(CurrentWindow)

        ' The same attributes object serves both as the condition parameter and for the Bore
        ' Backset lookup, so both see the same window and assembly ID.
        attributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Lazy evaluation: CustomCondition runs only while the not-set flag is True, and clearing
        ' the flag afterwards lets later checks reuse CF_ICAP223.
        If winProps.CFNotSet_ICAP223 Then
            winProps.CF_ICAP223 = CustomCondition(ConditionName:="ICAP223", ConditionParam:=New CustomBOMValueConditionParam(attributes))
            winProps.CFNotSet_ICAP223 = False
        End If
        ConditionalResult = winProps.CF_ICAP223

        ' Example: if ICAP223 evaluates True and Bore Backset is, say, "1.5", this block sets rc
        ' to "1.5" and the negated block below is skipped.
        If ConditionalResult = True Then
            'Implementation of Rule # 281
            StandardWindowInstructionValue = Me.GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Bore Backset")
            ' The fetched text is returned as it is, with no parsing, because this rule does no
            ' arithmetic.
            rc = StandardWindowInstructionValue
            ' Logged as a virtual function rule with its function name and arguments, so the
            ' history shows which instruction supplied the value.
            Me.AddHistoryLogEntryVirtualFunctionRule(10459, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Backset"})
        End If

        ' The flag was cleared above, so this check normally finds nothing to do and the second
        ' test reuses the cached result instead of calling CustomCondition again.
        If winProps.CFNotSet_ICAP223 Then
            winProps.CF_ICAP223 = CustomCondition(ConditionName:="ICAP223", ConditionParam:=New CustomBOMValueConditionParam(attributes))
            winProps.CFNotSet_ICAP223 = False
        End If
        ' Negating the same cached flag makes the two rule blocks opposites, so one of them
        ' assigns rc.
        ConditionalResult = Not winProps.CF_ICAP223

        If ConditionalResult = True Then
            'Implementation of Rule # 281
            StandardWindowInstructionValue = "0"
            rc = StandardWindowInstructionValue
            Me.AddHistoryLogEntryStandardValueRule(59036, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Value, BomHistoryTargets.Value, "0")
        End If

        ' Returns either the fetched Bore Backset text or "0", depending on which branch ran.
        Return rc

    End Function

End Class
