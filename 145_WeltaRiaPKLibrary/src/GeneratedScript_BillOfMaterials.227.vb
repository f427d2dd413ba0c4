' Computes the values of single bill-of-materials instructions for one window, with each
' GetWindowInstructionValue_CaseN function handling one case and returning its result as a string.
' Every function first packs the window, its parent wrapping and its grille app into a new
' BOMRule. It then either returns a fixed literal, or reads other instruction values of the
' "Current Assembly" through GetOtherAssemblyInstructionValue and combines them with Single add or
' subtract steps. Each step that sets or changes the result is logged through
' AddHistoryLogEntryStandardValueRule or AddHistoryLogEntryVirtualFunctionRule under its own rule
' number, after the result has been assigned, so each log entry carries the value as it stands
' after that step. Conditional cases cache a custom condition on a per-call WindowInfo object or
' test a quote answer through CSRuleVariableValue.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case292(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns "0" on every call. The condition flag is set to True just before it is tested,
        ' so the branch always runs, and history entry 59051 records the value before the function
        ' exits.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are read from the window before anything else, so a Nothing
        ' SourceWindow fails here with a null reference rather than later in the case logic.
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        ' The BOMRule bundles the window, its wrapping and its grille app, the same three objects
        ' that every case in this class packs before its own logic.
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            ' Assigning to the function name sets the return value without leaving the function,
            ' so the log call below receives the final "0" through
            ' GetWindowInstructionValue_Case292.
            GetWindowInstructionValue_Case292 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59051, GetWindowInstructionValue_Case292, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case293(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Same shape as the case above: unconditionally returns "0" and logs it under rule 59052.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            GetWindowInstructionValue_Case293 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59052, GetWindowInstructionValue_Case293, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case294(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Unconditionally returns "0" and logs it under rule 59053.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            GetWindowInstructionValue_Case294 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59053, GetWindowInstructionValue_Case294, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case295(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Unconditionally returns "0" and logs it under rule 59054.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            GetWindowInstructionValue_Case295 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59054, GetWindowInstructionValue_Case295, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case296(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Unconditionally returns "0" and logs it under rule 59055.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            GetWindowInstructionValue_Case296 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59055, GetWindowInstructionValue_Case296, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    '-Cut a single 
    Private Function GetWindowInstructionValue_Case272(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the literal "CUT" unconditionally and logs it as rule 10494. The text goes back
        ' to the caller unchanged.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "CUT"
            GetWindowInstructionValue_Case272 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10494, GetWindowInstructionValue_Case272, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "CUT")
            Exit Function
        End If
    End Function
    '-Assign a value using a new constant BOE value
    Private Function GetWindowInstructionValue_Case273(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the constant "2NDNOBLE" as it stands, logged under rule 58962.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "2NDNOBLE"
            GetWindowInstructionValue_Case273 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(58962, GetWindowInstructionValue_Case273, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "2NDNOBLE")
            Exit Function
        End If
    End Function
    '-Set Verticals Quantity
    Private Function GetWindowInstructionValue_Case274(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns "4" as a string, not a number, so any arithmetic on it is left to whoever
        ' consumes it. Logged under rule 58963.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "4"
            GetWindowInstructionValue_Case274 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(58963, GetWindowInstructionValue_Case274, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "4")
            Exit Function
        End If
    End Function
    '-GS-Set Horizontals Quantity
    Private Function GetWindowInstructionValue_Case275(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Unconditionally returns the string "5", logged under rule 10500.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "5"
            GetWindowInstructionValue_Case275 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10500, GetWindowInstructionValue_Case275, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "5")
            Exit Function
        End If
    End Function
    '--Set Horiz quantity to 1
    Private Function GetWindowInstructionValue_Case276(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Unconditionally returns the string "1", logged under rule 10502.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "1"
            GetWindowInstructionValue_Case276 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10502, GetWindowInstructionValue_Case276, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "1")
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Returns the same "2NDNOBLE" literal as case 273 but logs it under rule 10505, so the history
    ''' shows which case produced the value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case303(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "2NDNOBLE"
            GetWindowInstructionValue_Case303 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10505, GetWindowInstructionValue_Case303, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "2NDNOBLE")
            Exit Function
        End If
    End Function
    '-Current Calculation Instruction Value
    Private Function GetWindowInstructionValue_Case299(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the bracketed text "[LIWorkOrderNumber]" literally. No placeholder substitution
        ' takes place in this function, and the same text is logged under rule 10512.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "[LIWorkOrderNumber]"
            GetWindowInstructionValue_Case299 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10512, GetWindowInstructionValue_Case299, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "[LIWorkOrderNumber]")
            Exit Function
        End If
    End Function
    ''-Cut 0.0 using a part from a routine lookup instruction 
    Private Function GetWindowInstructionValue_Case309(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the two-character string "00", which is unequal to "0" in a string comparison
        ' even though both read as zero. Logged under rule 10535.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "00"
            GetWindowInstructionValue_Case309 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10535, GetWindowInstructionValue_Case309, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "00")
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Unconditionally returns "0", logged under rule 10536.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case310(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = "0"
            GetWindowInstructionValue_Case310 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10536, GetWindowInstructionValue_Case310, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Returns a single space rather than String.Empty, so a caller testing Length = 0 sees a
    ''' length of 1. Logged under rule 10537.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case311(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            Instruction_Value_ = " "
            GetWindowInstructionValue_Case311 = Instruction_Value_
            'Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(10537, GetWindowInstructionValue_Case311, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, " ")
            Exit Function
        End If
    End Function
    ''-Set Raceway Bore Backset
    Private Function GetWindowInstructionValue_Case312(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim bInstructionMet_ As Boolean
        ' A new WindowInfo_WNAIV312 is built on each call, so the cached ICAP223 result lives only
        ' for this call. CFNotSet_ICAP223 guards the CustomCondition call so that it runs at most
        ' once here.
        With New WindowInfo_WNAIV312(Window)
            ' oLookupAttributes ties the window to the assembly ID. It is passed both to the
            ' custom condition and to the Bore Backset lookup, so both read the same context.
            Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'it is need for filter the lookup instructions
            ' Evaluates custom condition "ICAP223" the first time it is needed, stores the answer,
            ' and clears the not-set flag so that later checks reuse it.
            If .CFNotSet_ICAP223 Then
                .CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(oLookupAttributes))
                .CFNotSet_ICAP223 = False
            End If

            bInstructionMet_ = .CF_ICAP223
            If (bInstructionMet_ = True) Then
                ' When the condition holds, the result is the current assembly's "Bore Backset"
                ' instruction value, taken as returned and logged as virtual function rule 10538.
                Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Bore Backset")
                GetWindowInstructionValue_Case312 = Instruction_Value_
                'Log Virtual Function Rule
                AddHistoryLogEntryVirtualFunctionRule(10538, GetWindowInstructionValue_Case312, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")
                Exit Function
            End If
            ' Reached only when the condition was false. The flag was already cleared above, so
            ' this block does not call CustomCondition again and the cached False is reused.
            If .CFNotSet_ICAP223 Then
                .CF_ICAP223 = CustomCondition("ICAP223", New CustomBOMValueConditionParam(oLookupAttributes))
                .CFNotSet_ICAP223 = False
            End If

            ' Negating the cached flag makes this branch the exact complement of the first, so one
            ' of the two always returns: either the Bore Backset lookup or "0" under rule 59056.
            bInstructionMet_ = Not .CF_ICAP223
            If (bInstructionMet_ = True) Then
                Instruction_Value_ = "0"
                GetWindowInstructionValue_Case312 = Instruction_Value_
                'Log Standard Value Lookup Rule
                AddHistoryLogEntryStandardValueRule(59056, GetWindowInstructionValue_Case312, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "0")
                Exit Function
            End If
        End With
    End Function
    ''-Subtract 8.875 from Rail Cut Out Height
    Private Function GetWindowInstructionValue_Case313(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        ' SingleValue_ holds the running result parsed from the function's return value, and
        ' OtherValue_ holds the operand of each step. Both are filled through FormatAsSingle
        ' before they are used.
        Dim SingleValue_ As Single = 0
        Dim OtherValue_ As Single = 0
        ' One lookup context is built for the whole function, so both assembly lookups below read
        ' from the same window and assembly ID.
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'it is need for filter the lookup instructions
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            ' Starts from the current assembly's "Slab Height" value and logs it as rule 59057
            ' before any arithmetic.
            Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Slab Height")
            GetWindowInstructionValue_Case313 = Instruction_Value_
            'Log Virtual Function Rule
            AddHistoryLogEntryVirtualFunctionRule(59057, GetWindowInstructionValue_Case313, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Slab Height")
            ' The constant 8.875 is given as text so that it goes through the same FormatAsSingle
            ' parsing as the looked-up values.
            Instruction_Value_ = "8.875"
            ' Subtracts only when both texts parse. If the running value parses but the operand
            ' does not, the result becomes the operand text. If the running value is empty, it
            ' becomes the m_sError message for 59058, and any other unparsed text is kept.
            ' Example: a Slab Height of "40" gives 40 - 8.875 = 31.125.
            If Me.FormatAsSingle(GetWindowInstructionValue_Case313, SingleValue_) Then
                If Me.FormatAsSingle(Instruction_Value_, OtherValue_) Then
                    SingleValue_ = SingleValue_ - OtherValue_
                    GetWindowInstructionValue_Case313 = Me.SingleToString(SingleValue_)
                Else
                    GetWindowInstructionValue_Case313 = Instruction_Value_
                End If
            ElseIf GetWindowInstructionValue_Case313.Length = 0 Then
                GetWindowInstructionValue_Case313 = String.Format(m_sError, "59058", "subtract from")
            End If

            '-Log Standard Value Lookup Rule
            AddHistoryLogEntryStandardValueRule(59058, GetWindowInstructionValue_Case313, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Window, "8.875")
            ' The second step subtracts the "Noble Panel #3 Cut Out Height" value from the
            ' previous result. With 31.125 and a height of "8.875", the result is 22.25, rendered
            ' by SingleToString and logged as 59059.
            Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Noble Panel #3 Cut Out Height")
            If Me.FormatAsSingle(GetWindowInstructionValue_Case313, SingleValue_) Then
                If Me.FormatAsSingle(Instruction_Value_, OtherValue_) Then
                    SingleValue_ = SingleValue_ - OtherValue_
                    GetWindowInstructionValue_Case313 = Me.SingleToString(SingleValue_)
                Else
                    GetWindowInstructionValue_Case313 = Instruction_Value_
                End If
            ElseIf GetWindowInstructionValue_Case313.Length = 0 Then
                ' Reached only when the running value is empty. Error text left by the first step
                ' is not empty, so it stays the result unless FormatAsSingle accepts it.
                GetWindowInstructionValue_Case313 = String.Format(m_sError, "59059", "subtract from")
            End If

            'Log Virtual Function Rule
            AddHistoryLogEntryVirtualFunctionRule(59059, GetWindowInstructionValue_Case313, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Cut Out Height")
            ' Exits after both steps, so the returned value is the one logged under rule 59059.
            Exit Function
        End If
    End Function
    ''-Set Noble Panel #3 Cut Out Width to 0.0
    Private Function GetWindowInstructionValue_Case314(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'it is need for filter the lookup instructions
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            ' Returns the current assembly's "Noble Panel #3 Cut Out Width" value exactly as
            ' looked up, with no numeric conversion, logged as rule 59061. An empty lookup result
            ' is returned as empty.
            Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Noble Panel #3 Cut Out Width")
            GetWindowInstructionValue_Case314 = Instruction_Value_
            'Log Virtual Function Rule
            AddHistoryLogEntryVirtualFunctionRule(59061, GetWindowInstructionValue_Case314, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Cut Out Width")
            Exit Function
        End If
    End Function
    ''-Set Noble Panel #3 Cut Out Height to 8.875
    Private Function GetWindowInstructionValue_Case315(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'it is need for filter the lookup instructions
        Dim bInstructionMet_ As Boolean = True
        If (bInstructionMet_ = True) Then
            ' Returns "Noble Panel #3 Cut Out Height" straight from the current assembly, logged
            ' under rule 59062. No constant is applied to it here.
            Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Noble Panel #3 Cut Out Height")
            GetWindowInstructionValue_Case315 = Instruction_Value_
            'Log Virtual Function Rule
            AddHistoryLogEntryVirtualFunctionRule(59062, GetWindowInstructionValue_Case315, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Cut Out Height")
            Exit Function
        End If
    End Function
    Private Function GetWindowInstructionValue_Case316(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.Grilleapp
        Dim rule As New BOMRule
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = Grilleapp
        Dim Instruction_Value_ As String = String.Empty
        ' Running sum and operand for the add-then-subtract steps below. Both stay 0 until
        ' FormatAsSingle fills them.
        Dim SingleValue_ As Single = 0
        Dim OtherValue_ As Single = 0
        Dim bInstructionMet_ As Boolean
        ' Builds a WindowInfo_WNAIV316 for this window. Its QV2_DoorPanel_ExecutivePanelAnswer
        ' member supplies the value handed to the rule variables below.
        With New WindowInfo_WNAIV316(Window)

            Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) 'it is need for filter the lookup instructions
            ' The first block always runs, so the result starts as the current assembly's
            ' "KVAL.6.156.10" value, logged as 59063. That value is returned unchanged when the
            ' later condition fails.
            bInstructionMet_ = True
            If (bInstructionMet_ = True) Then
                Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "KVAL.6.156.10")
                GetWindowInstructionValue_Case316 = Instruction_Value_
                'Log Virtual Function Rule
                AddHistoryLogEntryVirtualFunctionRule(59063, GetWindowInstructionValue_Case316, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.6.156.10")
            End If


            ' Stamps the rule with 59064 and case 316 before it is passed to CSRuleVariableValue,
            ' so the variable lookup below is made through a rule carrying these numbers.
            rule.SetMainProperties(59064, 0, 316, 0, 0, 0)
            ' The condition holds when the Executive Panel answer from the Door Panel section
            ' equals "NP12". A second lookup compares the answer with "NP15" only when the first
            ' comparison fails.
            bInstructionMet_ = (CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, .QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.QuoteWindow, "Door Panel", "Executive Panel")) = "NP12")
            If Not bInstructionMet_ Then
                bInstructionMet_ = (CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, .QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.QuoteWindow, "Door Panel", "Executive Panel")) = "NP15")
            End If


            ' For either answer, adds "Noble Panel #1 Cut Out Width" and then subtracts "Noble
            ' Panel #3 Cut Out Width". Example: a KVAL of "30", a #1 width of "10" and a #3 width
            ' of "4" give 30 + 10 = 40, then 40 - 4 = 36.
            If (bInstructionMet_ = True) Then
                Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Noble Panel #1 Cut Out Width")
                ' Uses the same parse rules as the subtraction steps. An unparsed operand replaces
                ' the result, an empty running value becomes the m_sError text for 59064, and
                ' other unparsed text is kept.
                If Me.FormatAsSingle(GetWindowInstructionValue_Case316, SingleValue_) Then
                    If Me.FormatAsSingle(Instruction_Value_, OtherValue_) Then
                        SingleValue_ = SingleValue_ + OtherValue_
                        GetWindowInstructionValue_Case316 = Me.SingleToString(SingleValue_)
                    Else
                        GetWindowInstructionValue_Case316 = Instruction_Value_
                    End If
                ElseIf GetWindowInstructionValue_Case316.Length = 0 Then
                    GetWindowInstructionValue_Case316 = String.Format(m_sError, "59064", "add to")
                End If

                'Log Virtual Function Rule
                AddHistoryLogEntryVirtualFunctionRule(59064, GetWindowInstructionValue_Case316, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Cut Out Width")
                ' Restamps the rule with 59065 for the subtraction step, so the rule no longer
                ' carries 59064 from this point on.
                rule.SetMainProperties(59065, 0, 316, 0, 0, 0)
                Instruction_Value_ = GetOtherAssemblyInstructionValue(oLookupAttributes, "Current Assembly", "Noble Panel #3 Cut Out Width")
                ' Works on the sum from the previous step. If that step left error text or an
                ' operand string, the subtraction is skipped unless FormatAsSingle accepts that
                ' text.
                If Me.FormatAsSingle(GetWindowInstructionValue_Case316, SingleValue_) Then
                    If Me.FormatAsSingle(Instruction_Value_, OtherValue_) Then
                        SingleValue_ = SingleValue_ - OtherValue_
                        GetWindowInstructionValue_Case316 = Me.SingleToString(SingleValue_)
                    Else
                        GetWindowInstructionValue_Case316 = Instruction_Value_
                    End If
                ElseIf GetWindowInstructionValue_Case316.Length = 0 Then
                    GetWindowInstructionValue_Case316 = String.Format(m_sError, "59065", "subtract from")
                End If

                'Log Virtual Function Rule
                AddHistoryLogEntryVirtualFunctionRule(59065, GetWindowInstructionValue_Case316, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Cut Out Width")
            End If


            ' Leaves after the conditional block whatever its outcome, so the result is either the
            ' bare KVAL value or the adjusted width.
            Exit Function
        End With
    End Function

End Class
