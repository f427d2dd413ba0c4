Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Methods"
    #Region "Filtering"

        ''' <summary>
        ''' Net effect: the instruction is dropped only when the series is 1 or 18, the glazing
        ''' answer is exactly "Thermo Exterior &amp; Interior", and the
        ''' DoesAssemblyNameContainInteriorRow custom condition is true; every other unit keeps it.
        ''' Example: series 18 with that glazing and the condition true returns False and logs rule
        ''' 86203; series 2 returns True with no log entry.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case896(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            ' Keep is the default. Only the final block can change it, so a unit that fails any
            ' test leaves no log entry.
            CSAssemblyInstructionFilteringReturnValue = True

            ' FilterCondition is reused: first for the series 1 test, then, only if that did not
            ' fire, for the series 18 test.
            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE896(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            ' The custom condition is asked for only after series and glazing already match, so
            ' CustomCondition is never called for other units.
            If (FilterCondition) Then
            ' The NotSet flag caches the result on WindowInfo, so both series branches share a
            ' single CustomCondition call.
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            ' This is also reached for series 1 with the interior condition false. The series 18
            ' test then fails by itself, so the custom condition is not needed a second time.
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            If (FilterCondition) Then
            ' The return value is set before logging so that the entry records the exclusion
            ' (False).
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE896 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86203, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same rule as Case896; only the WindowInfo type and the log rule id (86204) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case780(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE780(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            If (FilterCondition) Then
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            ' This is reached when the series 1 path did not fire; the cached custom result is
            ' reused if it was already computed.
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            If (FilterCondition) Then
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE780 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86204, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same rule as Case896; only the WindowInfo type and the log rule id (86205) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case781(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE781(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            If (FilterCondition) Then
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            If (FilterCondition) Then
            ' The result is set before logging so that the entry records False.
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE781 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86205, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Net effect: the instruction is kept only when GrilleAppInfo.iGAI is neither 0 nor 10 and
        ''' the series/glazing/interior check does not drop it. Example: iGAI = 5 on series 3 is
        ''' kept; iGAI = 10 is dropped; iGAI = 5 on series 18 with "Thermo Exterior &amp; Interior"
        ''' glazing and the interior condition true is dropped.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case254(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = true

            Dim SourceGrilleAppInstance As AGrilleApp
                    SourceGrilleAppInstance = Nothing
                    ' SourceWindow is read here before anything else, so a Nothing window fails at
                    ' this line. The grille object may itself be Nothing and is passed on as it
                    ' is.
                    SourceGrilleAppInstance = SourceWindow.Grilleapp
            Dim GrilleAppInfo As New GrilleAppInfo_WNAIE254(SourceGrilleAppInstance)
            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE254(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior = TRUE
        'THEN = FALSE
                If true
                ' This block runs on every call, so the instruction always starts out excluded and
                ' rule 24414 is always written to the history log; only the grille check below can
                ' put it back.
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on GAINotEquals10AndTpi - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(24414, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                ' Order matters: this test must follow the exclusion above, because it is the only
                ' step that turns the result back to True. With iGAI = 0 or 10 nothing restores
                ' it, so the instruction stays out.
                If (Not(((GrilleAppInfo.iGAI = 0) OrElse (GrilleAppInfo.iGAI = 10))))
                ' This writes a second log entry with CustomFunctionNoFilter, so a kept
                ' instruction shows both the exclusion (24414) and its reversal (24417).
                CSAssemblyInstructionFilteringReturnValue = True
                'Filtered on GAINotEquals10AndTpi - False
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(24417, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionNoFilter, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                ' This check runs whatever the grille result was and can only set False, so it can
                ' drop an instruction the grille check just kept. It is the same
                ' series/glazing/interior rule as in Case896.
                FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
                If (Not FilterCondition) Then
                    FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                    If (FilterCondition) Then
                    If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                        WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                    End If
                        FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This exclusion overrides the grille result; the earlier grille entries stay in
                ' the log next to this one.
                If (FilterCondition) Then
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on WNAIE254 - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(86192, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same logic as Case254: it always starts excluded, is put back only when iGAI is neither
        ''' 0 nor 10, and can then be dropped again by the series/glazing/interior rule. Only the
        ''' WindowInfo and GrilleAppInfo types and the log rule ids (24418, 47606, 86193) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case255(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = true

            Dim SourceGrilleAppInstance As AGrilleApp
                    SourceGrilleAppInstance = Nothing
                    SourceGrilleAppInstance = SourceWindow.Grilleapp
            Dim GrilleAppInfo As New GrilleAppInfo_WNAIE255(SourceGrilleAppInstance)
            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE255(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior = TRUE
        'THEN = FALSE
                If true
                ' This block runs on every call, so rule 24418 is always logged and the
                ' instruction stays out unless the next check restores it.
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on GAINotEquals10AndTpi - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(24418, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                ' Must stay after the exclusion above; it is the only step that sets True again.
                If (Not(((GrilleAppInfo.iGAI = 0) OrElse (GrilleAppInfo.iGAI = 10))))
                CSAssemblyInstructionFilteringReturnValue = True
                'Filtered on GAINotEquals10AndTpi - False
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(47606, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionNoFilter, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
                If (Not FilterCondition) Then
                    FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                    If (FilterCondition) Then
                    If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                        WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                    End If
                        FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This can drop an instruction the grille check kept; it never sets True.
                If (FilterCondition) Then
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on WNAIE255 - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(86193, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Net effect: the grille check here is the reverse of Case254: iGAI = 0 or 10 drops the
        ''' instruction. Then the series/glazing/interior rule can drop it too. Nothing in this
        ''' function sets True after a drop, so any single failing check is final.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case870(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = true

            Dim SourceGrilleAppInstance As AGrilleApp
                    SourceGrilleAppInstance = Nothing
                    SourceGrilleAppInstance = SourceWindow.Grilleapp
            Dim GrilleAppInfo As New GrilleAppInfo_WNAIE870(SourceGrilleAppInstance)
            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE870(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior = TRUE
        'THEN = FALSE
                If ((GrilleAppInfo.iGAI = 0) OrElse (GrilleAppInfo.iGAI = 10))
                ' Nothing later sets True again, so this drop holds even when the series check
                ' below finds nothing.
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on GAIEQualsToOrTpi - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(70257, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                ' This runs even after a grille drop, so one instruction can get two log entries
                ' (70257 and 86194).
                FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
                If (Not FilterCondition) Then
                    FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                    If (FilterCondition) Then
                    If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                        WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                    End If
                        FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                If (FilterCondition) Then
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on WNAIE870 - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(86194, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same rule as Case896; only the WindowInfo type and the log rule id (86195) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case1044(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE1044(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            If (FilterCondition) Then
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            If (FilterCondition) Then
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE1044 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86195, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same rule as Case896; only the WindowInfo type and the log rule id (86196) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case894(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE894(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            If (FilterCondition) Then
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            If (FilterCondition) Then
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE894 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86196, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same rule as Case896; only the WindowInfo type and the log rule id (86197) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case895(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE895(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior
        'THEN NE "True" (Remove Notes Row)
            FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
            If (FilterCondition) Then
            If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
            End If
                FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
            If (Not FilterCondition) Then
                FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            ' This block is the only place this function can return False; every other path keeps
            ' the instruction.
            If (FilterCondition) Then
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on WNAIE895 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(86197, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' Same logic as Case870: iGAI = 0 or 10 drops the instruction, and the
        ''' series/glazing/interior rule can also drop it. Only the types and log rule ids (70256,
        ''' 86198) differ.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case869(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = true

            Dim SourceGrilleAppInstance As AGrilleApp
                    SourceGrilleAppInstance = Nothing
                    SourceGrilleAppInstance = SourceWindow.Grilleapp
            Dim GrilleAppInfo As New GrilleAppInfo_WNAIE869(SourceGrilleAppInstance)
            Dim FilterCondition As Boolean
            Dim WindowInfo As New WindowInfo_WNAIE869(SourceWindow)
                'IF 1) (UnitType.SeriesID = 1 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior") OR
        '2) (UnitType.SeriesID = 18 AND Glass_GlazingMethod.Answer == "Thermo Exterior & Interior")
        'AND AssemblyNameContainsInterior = TRUE
        'THEN = FALSE
                If ((GrilleAppInfo.iGAI = 0) OrElse (GrilleAppInfo.iGAI = 10))
                ' This drop is final; no later step in this function sets True.
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on GAIEQualsToOrTpi - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(70256, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If
                ' This runs even after a grille drop, so one instruction can be logged twice,
                ' under 70256 and 86198.
                FilterCondition = ((WindowInfo.iSeriesID = 1) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                If (FilterCondition) Then
                If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                        New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                End If
                    FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                End If
                If (Not FilterCondition) Then
                    FilterCondition = ((WindowInfo.iSeriesID = 18) And (WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
                    If (FilterCondition) Then
                    If (WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                        WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
                            New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = false
                    End If
                        FilterCondition = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                If (FilterCondition) Then
                CSAssemblyInstructionFilteringReturnValue = False
                'Filtered on WNAIE869 - True
                'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                    AddHistoryLogEntryFilterRule(86198, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                        -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
                'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
                End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

        ''' <summary>
        ''' The four checks are independent and each one can only set False, so the instruction is
        ''' kept only when all of them pass: frame material exactly "PVC", one of the five listed
        ''' brickmould answers, swing not "Outswing", and IsExtJambG7P25 false. Each failing check
        ''' writes its own log entry, so one instruction can get up to four entries (57671 to
        ''' 57674).
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case678(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
            'This function is used to apply filtering criteria to Assembly Instructions in a case tool statement.
            'It returns a boolean value that specifies whether the instruction should be carried foward into the BOM (true) or not (false).
            'In other words, if the function returns "true" then the Assembly Instruction will be included in the BOM and
            'if the fucntion returns "false" then the Assembly Instruction will not be included in the BOM.

            Dim CSAssemblyInstructionFilteringReturnValue As Boolean
            CSAssemblyInstructionFilteringReturnValue = True

            Dim WindowInfo As New WindowInfo_WNAIE678(SourceWindow)
                'IF 1) QV2_Frame_ExteriorFrameMaterial.Answer <> "PVC" OR
            '2) QV3_Frame_BrickmouldorNailFin.Answer <> "Wood Brickmould, Ext Sill 1 1/4"" AND
            '   QV3_Frame_BrickmouldorNailFin.Answer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4"" AND
            '   QV3_Frame_BrickmouldorNailFin.Answer <> "PVC Brickmould, Ext Sill 1 1/4"" AND
            '   QV3_Frame_BrickmouldorNailFin.Answer <> "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4"" AND
            '   QV3_Frame_BrickmouldorNailFin.Answer <> "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4"" OR
            '3) QV5_UnitType_SwingOrientation = "Outswing" OR
            '4) ExteriorJambExtension.G7_P25 = TRUE
            'THEN = FALSE
            If (WindowInfo.QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC")
            ' Any frame material other than exactly "PVC", including an empty answer, drops the
            ' instruction.
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC" - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(57671, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
            End If
            ' Each literal ends in three double quotes, which VB reads as one double-quote
            ' character, so the stored answer must end with the inch mark, as in Ext Sill 1 1/4".
            ' An answer without that mark matches none of the five and drops the instruction.
            ' AndAlso stops at the first listed answer that matches, so the drop happens only when
            ' the answer is none of them.
            If (((WindowInfo.QV3_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""")) _
               AndAlso ((WindowInfo.QV3_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")) _
               AndAlso ((WindowInfo.QV3_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould, Ext Sill 1 1/4""")) _
               AndAlso ((WindowInfo.QV3_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")) _
               AndAlso ((WindowInfo.QV3_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")))
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on QV3_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4"" - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(57672, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
            End If
            ' Only the exact text "Outswing" drops the instruction; any other swing answer,
            ' including an empty one, passes.
            If (WindowInfo.QV5_UnitType_SwingOrientationAnswer = "Outswing")
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on QV5_UnitType_SwingOrientationAnswer = "Outswing" - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(57673, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
            End If
            ' Unlike the other cases, this custom condition does not depend on any earlier result,
            ' so it is evaluated even after an earlier check has already dropped the instruction.
            ' The NotSet flag limits it to one CustomCondition call per WindowInfo.
            If (WindowInfo.CFNotSet_IsExtJambG7P25) Then
                WindowInfo.CF_IsExtJambG7P25 = CustomCondition("IsExtJambG7P25", _
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_IsExtJambG7P25 = false
            End If
            ' The custom result is read from WindowInfo, so the flag and cache above must run
            ' first or a default value would be tested.
            If ((WindowInfo.CF_IsExtJambG7P25))
            CSAssemblyInstructionFilteringReturnValue = False
            'Filtered on IsExtJambG7P25 - True
            'Sets "True" filter on: PK.WorksheetEntries.Quantity Value
                AddHistoryLogEntryFilterRule(57674, CSAssemblyInstructionFilteringReturnValue, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.CustomFunctionCondition, BomHistoryTargets.AssemblyInstruction)
            'Nested Filters are not completely supported here.  Only Actions at the Current assembly instruction will be supported.
            End If

            Return (CSAssemblyInstructionFilteringReturnValue)
        End Function

    #End Region
#End Region
End Class
