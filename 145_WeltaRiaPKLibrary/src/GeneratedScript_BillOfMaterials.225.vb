' Computes three window instruction values for a bill of materials by reading other instructions
' of the same assembly through GetOtherAssemblyInstructionValue and recording each step with the
' inherited history-log helpers. The rule 58984 function passes a running string result through a
' fixed sequence of subtractions, a halving and additions. Every step depends on the one before
' it, so the order cannot change without changing the result. The Case283 and Case284 functions
' each wrap a SourceWindow and assembly ID in a BOMLookupRoutineAttributes object and return a
' single looked-up value unchanged. In the rule 58984 chain, text that does not parse as a number
' is carried forward in place of a result rather than raising an error.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Window Instruction Rules 58825 to 58916 "

    '=======================================================
    '   --  Window Instruction Rule  --   RuleNumber = 58984
    '=======================================================
    Private Function GetWindowInstructionValue_Case282_R58984(ByVal AssemblyID As Integer, _
         ByVal InstructionID As Integer, ByVal rc As String, _
         ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
         ByVal winProps As WindowInfo_WNAIV282, _
         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' sSH and sCH hold raw strings and dSH and dCH their parsed Single values. dSH is refilled
        ' from rc at every step, so rc, not dSH, carries the running value from one step to the
        ' next.
        Dim sSH As String = String.Empty
        Dim sCH As String = String.Empty
        Dim dSH As Single = 0
        Dim dCH As Single = 0
        Dim CanContinue As Boolean = True

        If CanContinue Then
            'get slab height
            sSH = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Height")
            ' Whatever rc was passed in is discarded here, and the slab height string becomes the
            ' seed that every later step reads back from rc.
            rc = sSH 'we have to initialize this value for all following RCs

            ' Logged under 58975 with GetValue, the only step in this chain recorded as a fetch
            ' rather than an arithmetic action.
            AddHistoryLogEntryVirtualFunctionRule(58975, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.GetValue, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Slab Height"})

            'get cut out height of panel #1
            sCH = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Height")

            ' Each step has three outcomes. If both strings are numeric, the cut-out height is
            ' subtracted. If rc is numeric but sCH is not, sCH's text replaces rc. If rc is not
            ' numeric, an empty rc becomes an error built from m_sError with 58976 and "subtract
            ' from", and any other text is left for the following steps.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH -= dCH
                    rc = SingleToString(dSH)
                Else
                    ' A lookup that returned non-numeric text overwrites the running value, so
                    ' that text, not a number, is what every later step sees and keeps.
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58976), "subtract from")
            End If

            ' The log records rc after the step, whichever of the three outcomes produced it.
            AddHistoryLogEntryVirtualFunctionRule(58976, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.Subtract_CurrentInstruction_By, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #1 Cut Out Height"})

            'get cut out height of panel #2
            sCH = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Cut Out Height")

            ' Same pattern as the panel #1 step. If that step left rc non-numeric, this one keeps
            ' that text instead of subtracting, and an empty rc turns into the 58977 error
            ' message.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH -= dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58977), "subtract from")
            End If

            AddHistoryLogEntryVirtualFunctionRule(58977, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.Subtract_CurrentInstruction_By, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #2 Cut Out Height"})

            'get cut out height of panel #3
            sCH = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Cut Out Height")

            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH -= dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58978), "subtract from")
            End If

            AddHistoryLogEntryVirtualFunctionRule(58978, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.Subtract_CurrentInstruction_By, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #3 Cut Out Height"})

            'subtract 5.125 from rc
            sCH = "5.125"

            ' Worked example: a slab height of 60 with cut-outs of 10, 8 and 6 leaves rc at 36
            ' here, and subtracting 5.125 gives 30.875.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH -= dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (59060), "subtract from")
            End If

            ' Fixed operands are logged with AddHistoryLogEntryStandardValueRule and the literal
            ' operand text, leaving its two optional arguments out, instead of the lookup form
            ' used for values read from other instructions.
            AddHistoryLogEntryStandardValueRule(59060, rc, AssemblyID, InstructionID, , , _
                BomHistoryActions.Subtract_CurrentInstruction_By, _
                BomHistoryTargets.CurrentInstruction, "5.125")

            'subtract 8.875 from rc
            sCH = "8.875"

            ' Continuing the example, 30.875 - 8.875 = 22.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH -= dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58980), "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(58980, rc, AssemblyID, InstructionID, , , _
                BomHistoryActions.Subtract_CurrentInstruction_By, _
                BomHistoryTargets.CurrentInstruction, "8.875")

            'divide by 2
            sCH = "2"

            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    ' This step divides instead of subtracting: 22 / 2 = 11. Its error text uses
                    ' "divide by" with 58981.
                    dSH /= dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58981), "divide by")
            End If

            AddHistoryLogEntryStandardValueRule(58981, rc, AssemblyID, InstructionID, , , _
                BomHistoryActions.DivideCurrentInstructionBy, _
                BomHistoryTargets.CurrentInstruction, "2")

            'add 5.125 to rc
            sCH = "5.125"

            ' Continuing the example, 11 + 5.125 = 16.125.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH += dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (59037), "add to")
            End If

            AddHistoryLogEntryStandardValueRule(59037, rc, AssemblyID, InstructionID, , , _
                BomHistoryActions.Add_Value_To, BomHistoryTargets.CurrentInstruction, "5.125")

            'add noble panel #1 cut out height to rc
            sCH = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Height")

            ' Panel #1's cut-out height is read a second time and added back after the halving, so
            ' its net effect is to add half of it. With the example values, (60 - 10 - 8 - 6 - 14)
            ' / 2 + 5.125 + 10 = 26.125.
            If FormatAsSingle(rc, dSH) Then
                If FormatAsSingle(sCH, dCH) Then
                    dSH += dCH
                    rc = SingleToString(dSH)
                Else
                    rc = sCH
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, (58983), "add to")
            End If

            ' This is the last log entry, recorded under 58983, and it holds the final value that
            ' is returned.
            AddHistoryLogEntryVirtualFunctionRule(58983, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.Add_Value_To, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #1 Cut Out Height"})

        End If

        ' The result is a number string, the text of a lookup that failed to parse, or an error
        ' message from m_sError. All three are plain strings, so callers must tell them apart by
        ' content.
        Return rc
    End Function

    '=======================================================
    '  --  Window Instruction Rule --  Instruction 283
    '=======================================================
    Private Function GetWindowInstructionValue_Case283(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty 'holds value of instruction...
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As WeltaRia.AWindow
        Dim oParentWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp

        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read
        ' straight away and reading a member of Nothing throws.
        oWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing

        'get wrapping and gridapp objects from SourceWindow inputed
        oParentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create rule and attributes objects...
        'Populating the rule object with current Window, wrapping, grilleapp objects
        oRule = New BOMRule
        With oRule
            .Window = oWindow
            .Wrapping = oParentWrapping
            .GrilleApp = oGrilleApp
        End With

        Dim sRcValue As String = String.Empty

        ' Built from the same window and AssemblyID, this attributes object is the only context
        ' handed to the lookup below.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'populating the attributes object with window object and current assembly ID

        Dim CanContinue As Boolean = True 'if things mess up this value will be false

        'get cut out width of panel #2
        If CanContinue Then

            ' The looked-up string is returned with no parsing or arithmetic, so an empty or
            ' non-numeric value passes straight to the caller.
            sRcValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Cut Out Width")

            'set instruction value
            sValue = sRcValue

            ' This GetValue entry under 58985 is the only history entry this instruction writes.
            AddHistoryLogEntryVirtualFunctionRule(58985, sValue, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.GetValue, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #2 Cut Out Width"})
        End If

        Return sValue
    End Function

    '=======================================================
    '  --  Window Instruction Rule --  Instruction 284
    '=======================================================
    Private Function GetWindowInstructionValue_Case284(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Mirrors Case283 step for step, differing only in reading panel #2's cut-out height
        ' instead of its width and in logging under 58986.
        Dim sValue As String = String.Empty 'holds value of instruction...
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As WeltaRia.AWindow
        Dim oParentWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp

        oWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing

        'get wrapping and gridapp objects from SourceWindow inputed
        oParentWrapping = oWindow.ParentWrapping
        ' As in Case283, SourceWindow must not be Nothing, since its members are read here before
        ' any lookup.
        oGrilleApp = oWindow.Grilleapp

        'Create rule and attributes objects...
        'Populating the rule object with current Window, wrapping, grilleapp objects
        oRule = New BOMRule
        With oRule
            .Window = oWindow
            .Wrapping = oParentWrapping
            .GrilleApp = oGrilleApp
        End With

        Dim sRcValue As String = String.Empty

        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'populating the attributes object with window object and current assembly ID

        Dim CanContinue As Boolean = True 'if things mess up this value will be false

        'get cut out height of panel #2
        If CanContinue Then

            ' The same "Noble Panel #2 Cut Out Height" value that rule 58984 subtracts is returned
            ' here on its own.
            sRcValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Cut Out Height")

            'set instruction value
            sValue = sRcValue

            AddHistoryLogEntryVirtualFunctionRule(58986, sValue, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.GetValue, BomHistoryTargets.CurrentInstruction, _
                "Get Other Assembly Instruction Value", New String() {"Current Assembly", _
                "Noble Panel #2 Cut Out Height"})
        End If

        ' Returns exactly what the lookup gave, after logging it under 58986.
        Return sValue
    End Function
#End Region


End Class
