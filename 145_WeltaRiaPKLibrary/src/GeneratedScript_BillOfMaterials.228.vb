Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Component code for WindowInstructions"
    ''' <summary>
    ''' Returns the current assembly's "KVAL.8.126.10" instruction value unchanged, and logs it
    ''' as a virtual-function rule. Case339 reads the same instruction by the same name.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case317(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        ' This dereferences SourceWindow before anything else, so SourceWindow must not be
        ' Nothing; a Nothing window throws here.
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        'Instantiates and uses BOMLookupRoutineAttributes to save time.
        Dim params As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is the constant True, so this block always runs and the function
        ' always sets its result.
        If True Then
            ' The instruction is found by its exact name text within the current assembly.
            ' Whatever string comes back, including an empty one, is returned and logged as
            ' is.
            instructValue = GetOtherAssemblyInstructionValue(params, "Current Assembly", "KVAL.8.126.10")
            GetWindowInstructionValue_Case317 = instructValue
            ' The log entry records the lookup kind, the assembly scope and the instruction
            ' name alongside the value. These three texts must stay in step with the arguments
            ' of the lookup call above.
            Me.AddHistoryLogEntryVirtualFunctionRule(10546, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.8.126.10")
        End If
    End Function 'GetWindowInstructionValue_Case317

    ''' <summary>
    ''' Returns the fixed string "0" for this instruction and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case318(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        ' This block always runs, so the result is never left as Nothing.
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case318 = instructValue
            ' The logged value and the final literal argument are the same "0"; keep both
            ' equal to the returned string when changing it.
            Me.AddHistoryLogEntryStandardValueRule(10547, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case318

    ''' <summary>
    ''' Returns the fixed string "0" and logs it under its own entry number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case319(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case319 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10548, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case319

    ''' <summary>
    ''' Returns the fixed string "0." with a trailing period. The value is returned as this
    ''' exact text, so callers get "0." and not "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case320(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0.
            'Code to set Value(String) as static value
            instructValue = "0."
            GetWindowInstructionValue_Case320 = instructValue
            ' The logged literal carries the same trailing period as the returned value.
            Me.AddHistoryLogEntryStandardValueRule(10549, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0.")
        End If
    End Function 'GetWindowInstructionValue_Case320

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case321(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case321 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10550, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case321

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case322(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case322 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10551, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case322

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case323(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case323 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10552, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case323

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case324(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case324 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10553, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case324

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case325(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case325 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10554, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case325

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case326(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case326 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10555, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case326

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case327(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case327 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10556, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case327

    ''' <summary>
    ''' Returns the fixed text "CUT" in upper case, exactly as written, and logs it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case300(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with text CUT
            'Code to set Value(String) as static value
            instructValue = "CUT"
            GetWindowInstructionValue_Case300 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10557, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "CUT")
        End If
    End Function 'GetWindowInstructionValue_Case300

    ''' <summary>
    ''' Returns the fixed text "3RD NOBLE", the same value as case 308. Each case logs under its
    ''' own entry number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case304(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with text 3RD NOBLE
            'Code to set Value(String) as static value
            instructValue = "3RD NOBLE"
            GetWindowInstructionValue_Case304 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10558, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "3RD NOBLE")
        End If
    End Function 'GetWindowInstructionValue_Case304

    ''' <summary>
    ''' Returns the fixed string "4" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case305(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 4
            'Code to set Value(String) as static value
            instructValue = "4"
            GetWindowInstructionValue_Case305 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10559, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "4")
        End If
    End Function 'GetWindowInstructionValue_Case305

    ''' <summary>
    ''' Returns the fixed string "5" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case306(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 5
            'Code to set Value(String) as static value
            instructValue = "5"
            GetWindowInstructionValue_Case306 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10560, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "5")
        End If
    End Function 'GetWindowInstructionValue_Case306

    ''' <summary>
    ''' Returns the fixed string "1" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case307(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 1
            'Code to set Value(String) as static value
            instructValue = "1"
            GetWindowInstructionValue_Case307 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10561, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "1")
        End If
    End Function 'GetWindowInstructionValue_Case307

    ''' <summary>
    ''' Returns the fixed text "3RD NOBLE", the same value as case 304, under a different log
    ''' entry number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case308(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with text 3RD NOBLE
            'Code to set Value(String) as static value
            instructValue = "3RD NOBLE"
            GetWindowInstructionValue_Case308 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10562, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "3RD NOBLE")
        End If
    End Function 'GetWindowInstructionValue_Case308

    ''' <summary>
    ''' Returns the bracketed text "[LIWorkOrderNumber]" literally. No substitution of the
    ''' bracketed name happens in this function, so the brackets are part of the returned value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case328(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with text [LIWorkOrderNumber]
            'Code to set Value(String) as static value
            instructValue = "[LIWorkOrderNumber]"
            GetWindowInstructionValue_Case328 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10579, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "[LIWorkOrderNumber]")
        End If
    End Function 'GetWindowInstructionValue_Case328

    ''' <summary>
    ''' Returns the two-character string "00". It is text, so it is not shortened to "0"; a text
    ''' comparison with case 336's "0" does not match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case335(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 00
            'Code to set Value(String) as static value
            instructValue = "00"
            GetWindowInstructionValue_Case335 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10580, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "00")
        End If
    End Function 'GetWindowInstructionValue_Case335

    ''' <summary>
    ''' Returns the fixed string "0" and logs it as a standard-value rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case336(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with number 0
            'Code to set Value(String) as static value
            instructValue = "0"
            GetWindowInstructionValue_Case336 = instructValue
            Me.AddHistoryLogEntryStandardValueRule(10581, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
        End If
    End Function 'GetWindowInstructionValue_Case336

    ''' <summary>
    ''' Returns a single space, which is not the same as the empty string that instructValue
    ''' starts with. A caller testing for an empty value will see this as non-empty, with length
    ''' 1.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case337(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        If True Then
            'Instruction has static value assigned with blank
            'Code to set Value(String) as static value
            instructValue = " "
            GetWindowInstructionValue_Case337 = instructValue
            ' The logged literal is the same single space as the returned value.
            Me.AddHistoryLogEntryStandardValueRule(10582, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, " ")
        End If
    End Function 'GetWindowInstructionValue_Case337

    ''' <summary>
    ''' Returns one of two values depending on the ICAP223 custom condition. If it holds, the
    ''' value comes from the current assembly's "Bore Backset" instruction; otherwise the value
    ''' is the literal "0". The two branches test opposite results of the same cached flag, so
    ''' exactly one of them sets the return value and writes a log entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case338(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        ' The condition result and its "not set" flag are kept on this WindowInfo_WNAIV338
        ' instance, which is built from sourceWnd for this call. Both checks below read the
        ' same instance.
        With New WindowInfo_WNAIV338(sourceWnd)
            'Instantiates and uses BOMLookupRoutineAttributes to save time.
            Dim params As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
            ' The condition is evaluated lazily. CustomCondition runs only while the flag says
            ' no result has been stored yet. After that, the stored CF_ICAP223 is reused.
            If .CFNotSet_ICAP223 Then
                ' The same params object is passed to the condition and to the lookup below,
                ' so both see the same window and AssemblyID.
                .CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(params))
                ' The flag must be cleared after the result is stored. Otherwise the block at
                ' the second check would call CustomCondition again, and the two branches
                ' could test different results.
                .CFNotSet_ICAP223 = False
            End If
            ' This is the True branch. Its counterpart further down tests Not CF_ICAP223, so
            ' the two branches are mutually exclusive.
            If .CF_ICAP223 Then
                instructValue = GetOtherAssemblyInstructionValue(params, "Current Assembly", "Bore Backset")
                GetWindowInstructionValue_Case338 = instructValue
                ' Each branch logs under its own number, 10583 here and 59066 below, so the
                ' two outcomes are recorded as different entries.
                Me.AddHistoryLogEntryVirtualFunctionRule(10583, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")
            End If
            ' The block above has already cleared the flag, so this repeated check leaves the
            ' cached result alone. The condition that follows therefore tests the same value
            ' the first branch saw.
            If .CFNotSet_ICAP223 Then
                .CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(params))
                .CFNotSet_ICAP223 = False
            End If
            ' This is reached with the stored result False. In that case the first branch did
            ' not run, and this branch supplies the return value.
            If Not .CF_ICAP223 Then
                ' The fallback is the string "0". No lookup is made, whatever the "Bore
                ' Backset" instruction holds.
                instructValue = "0"
                GetWindowInstructionValue_Case338 = instructValue
                ' The last argument repeats the literal value. If the value on the line above
                ' is changed, change it here too so the log matches the result.
                Me.AddHistoryLogEntryStandardValueRule(59066, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "0")
            End If
        End With 'WindowInfo_WNAIV338
    End Function 'GetWindowInstructionValue_Case338

    ''' <summary>
    ''' Returns the current assembly's "KVAL.8.126.10" instruction value, the same lookup as
    ''' case 317, and logs it under its own entry number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case339(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        'Instantiates and uses BOMLookupRoutineAttributes to save time.
        Dim params As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The instruction name must match the other assembly's instruction exactly for the
            ' lookup to find it.
            instructValue = GetOtherAssemblyInstructionValue(params, "Current Assembly", "KVAL.8.126.10")
            GetWindowInstructionValue_Case339 = instructValue
            Me.AddHistoryLogEntryVirtualFunctionRule(10584, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.8.126.10")
        End If
    End Function 'GetWindowInstructionValue_Case339

    ''' <summary>
    ''' Returns the current assembly's "Noble Panel #4 Cut Out Width" instruction value
    ''' unchanged, and logs the lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case340(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        'Instantiates and uses BOMLookupRoutineAttributes to save time.
        Dim params As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The name includes spaces and the "#4" text, and it must match the instruction
            ' name exactly.
            instructValue = GetOtherAssemblyInstructionValue(params, "Current Assembly", "Noble Panel #4 Cut Out Width")
            GetWindowInstructionValue_Case340 = instructValue
            Me.AddHistoryLogEntryVirtualFunctionRule(59067, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #4 Cut Out Width")
        End If
    End Function 'GetWindowInstructionValue_Case340

    ''' <summary>
    ''' Returns the current assembly's "Noble Panel #4 Cut Out Height" instruction value
    ''' unchanged, and logs the lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case341(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE:18159-Updated 10-Feb-2011
        Dim sourceWnd As AWindow = SourceWindow
        Dim w As MIREVELWrapping = Nothing
        Dim g As AGrilleApp = Nothing
        w = sourceWnd.ParentWrapping
        g = sourceWnd.Grilleapp

        'NOTE:18283-Updated 15-Feb-2011
        'Adding the following to instantiate the WindowInstruction
        'value being changed, which is then stored in the BOMRule.
        Dim Rule As New BOMRule
        Rule.Window = sourceWnd
        Rule.Wrapping = w
        Rule.GrilleApp = g
        'NOTE:18283-02.15.11
        'Added the following line to update HistoryLog
        Dim instructValue As String = String.Empty
        'Instantiates and uses BOMLookupRoutineAttributes to save time.
        Dim params As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            instructValue = GetOtherAssemblyInstructionValue(params, "Current Assembly", "Noble Panel #4 Cut Out Height")
            GetWindowInstructionValue_Case341 = instructValue
            ' The log arguments repeat the lookup's scope and instruction name, so a change to
            ' the name above must be made here as well.
            Me.AddHistoryLogEntryVirtualFunctionRule(59068, instructValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #4 Cut Out Height")
        End If
    End Function 'GetWindowInstructionValue_Case341

#End Region 'Component code for WindowInstructions

End Class 'GeneratedScript_BillOfMaterials
