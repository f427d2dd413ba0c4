Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ' Functions defined only to add InstructionValue elements to the history log
    Private Function GetWindowInstructionValue_Case1002(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the Internal Product SKU answer from the Unit Type section unchanged, logged as
        ' rule 76237.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sCurrentValue As String

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sCurrentValue = String.Empty


        ' Add an InstructionValue element to the history for this instruction
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is always true, so this assignment runs on every call.
        If (True) Then
            sCurrentValue = Me.GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Internal Product SKU")
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryVirtualFunctionRule(76237, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Question String Value (Window)", "Unit Type", "Internal Product SKU")

        End If

        Return GeneratedScriptValue
    End Function

    ' Functions defined only to add InstructionValue elements to the history log
    Private Function GetWindowInstructionValue_Case648(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Picks a fixed value by panel height. Heights below 74.375 are handed to the helper that
        ' calculates the value.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sCurrentValue As String

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sCurrentValue = String.Empty

        ' Begin formatting the current instruction by creating an IWindowInfo wrapper class
        Dim oWinInfo As New WindowInfo_WNAIV648(oWindow)

        ' Add an InstructionValue element to the history for this instruction
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (oWinInfo.DV1_PanelHeightValue >= 74.375) Then
            sCurrentValue = "31"
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryStandardValueRule(66157, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "31")

        End If
        ' Branches run in order and each later match overwrites the earlier one. A height of 95 or
        ' more first gets 31 and then ends with 26.
        If (oWinInfo.DV1_PanelHeightValue >= 95) Then
            sCurrentValue = "26"
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryStandardValueRule(85324, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "26")

        End If
        ' Exact match only. 75.875 already passed the 74.375 test, so its 31 is replaced by
        ' 29.4375. Every other height from 74.375 up to below 95 keeps 31.
        If (oWinInfo.DV1_PanelHeightValue = 75.875) Then
            sCurrentValue = "29.4375"
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryStandardValueRule(72767, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "29.4375")

        End If
        ' No branch above runs below 74.375, so the value handed on here is still the empty
        ' string. The helper must supply the whole value.
        If (oWinInfo.DV1_PanelHeightValue < 74.375) Then
            GeneratedScriptValue = GetWindowInstructionValue_Case648_R66158(AssemblyID, InstructionID, GeneratedScriptValue, oRule, oWinInfo, oAttributes)
        End If


        Return GeneratedScriptValue
    End Function
    ''' <summary>
    ''' Builds the value for panel heights under 74.375 in a fixed order. It first takes a starting
    ''' height, then applies the subtractions, then exactly one division. With the answer "Custom
    ''' Frame Height 83""-97", a frame height under 81.625 and a panel height of 70, the result is
    ''' (70 - 4 - 17) / 2 = 24.5. Moving a division ahead of the subtractions changes the result. rc
    ''' is passed ByVal, so only the returned value carries the changes.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case648_R66158(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV648, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Local variables to store string values from KeyValues.txt
        Dim sCurrentValue As String
        Dim fResult As Single
        Dim fValue As Single

        sCurrentValue = String.Empty
        fResult = 0
        fValue = 0

        ' First iteration condition is checked here
        If (InstructionID = 20) Then
            sCurrentValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Slab Height")

            rc = sCurrentValue


            Me.AddHistoryLogEntryVirtualFunctionRule(55510, rc, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Other Assembly Instruction Value", "Unit", "Slab Height")

        End If

        ' Each answer is paired with its own frame-height limit. Panel Height replaces rc only
        ' when the frame is below the limit for that answer. Otherwise rc keeps the Slab Height
        ' (instruction 20) or the value passed in.
        If ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 75 7/8""-99") AndAlso (winProps.DV3_FrameHeightValue < 74.5)) OrElse ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 79""-99") AndAlso (winProps.DV3_FrameHeightValue < 77.625)) OrElse ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 83""-97") AndAlso (winProps.DV3_FrameHeightValue < 81.625)) OrElse ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 84""-98") AndAlso (winProps.DV3_FrameHeightValue < 81.625)) OrElse ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 95""-98") AndAlso (winProps.DV3_FrameHeightValue < 93.625)) OrElse ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 75 7/8""-96") AndAlso (winProps.DV3_FrameHeightValue < 74.5)) Then
            sCurrentValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel Height")

            rc = sCurrentValue
            Me.AddHistoryLogEntryVirtualFunctionRule(55534, rc, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Other Assembly Instruction Value", "Unit", "Panel Height")

        End If

        ' This answer set and the "84""87.625" test below never overlap. At most one of the 4 and
        ' 5 subtractions applies.
        If ((winProps.DV2_CallHeightAnswer = "Custom Frame Height 83""-97") OrElse (winProps.DV2_CallHeightAnswer = "Custom Frame Height 84""-98") OrElse (winProps.DV2_CallHeightAnswer = "83""86.625") OrElse (winProps.DV2_CallHeightAnswer = "84""86.625")) Then
            sCurrentValue = "4"

            If Me.FormatAsSingle(rc, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    fResult = (fResult - fValue)
                    rc = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    rc = sCurrentValue
                End If
            ElseIf (rc.Length = 0) Then
                ' The empty-input branch runs only when rc does not parse and is empty. It writes
                ' the m_sError text into rc and adds an extra log entry before the standard one. A
                ' non-empty rc that does not parse is left unchanged by every arithmetic step.
                rc = String.Format(Me.m_sError, "55551", "subtract from")
                Me.AddHistoryLogEntry(BomHistoryActions.Subtracted, "55551", "4")
            End If
            AddHistoryLogEntryStandardValueRule(55551, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, "4")

        End If

        If (winProps.DV2_CallHeightAnswer = "84""87.625") Then
            sCurrentValue = "5"

            If Me.FormatAsSingle(rc, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    fResult = (fResult - fValue)
                    rc = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    rc = sCurrentValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "61446", "subtract from")
                Me.AddHistoryLogEntry(BomHistoryActions.Subtracted, "61446", "5")
            End If
            AddHistoryLogEntryStandardValueRule(61446, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, "5")

        End If

        ' Runs on every call. If nothing above supplied a number, this is where an empty rc
        ' becomes the 55511 error text.
        If (True) Then
            sCurrentValue = "17"

            If Me.FormatAsSingle(rc, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    fResult = (fResult - fValue)
                    rc = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    rc = sCurrentValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "55511", "subtract from")
                Me.AddHistoryLogEntry(BomHistoryActions.Subtracted, "55511", "17")
            End If
            AddHistoryLogEntryStandardValueRule(55511, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, "17")

        End If

        ' These three answers are the exact complement of the test below. Every call divides once,
        ' by 3 for these answers and by 2 for all others.
        If ((winProps.DV2_CallHeightAnswer = "95""98.625") OrElse (winProps.DV2_CallHeightAnswer = "Custom Frame Height 95""-97") OrElse (winProps.DV2_CallHeightAnswer = "Custom Frame Height 95""-98")) Then
            sCurrentValue = "3"

            If Me.FormatAsSingle(rc, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    ' The divisor is a fixed literal, so the division is never by zero.
                    fResult = (fResult / fValue)
                    rc = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    rc = sCurrentValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "55521", "divide by")
                Me.AddHistoryLogEntry(BomHistoryActions.Divided, "55521", "3")
            End If
            AddHistoryLogEntryStandardValueRule(55521, rc, AssemblyID, InstructionID, , , BomHistoryActions.Divided, BomHistoryTargets.CurrentInstructionValue, "3")

        End If

        ' Keep this list identical to the one above. Otherwise a value could be divided twice or
        ' not at all.
        If ((winProps.DV2_CallHeightAnswer <> "95""98.625") AndAlso (winProps.DV2_CallHeightAnswer <> "Custom Frame Height 95""-98") AndAlso (winProps.DV2_CallHeightAnswer <> "Custom Frame Height 95""-97")) Then
            sCurrentValue = "2"

            If Me.FormatAsSingle(rc, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    fResult = (fResult / fValue)
                    rc = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    rc = sCurrentValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "55523", "divide by")
                Me.AddHistoryLogEntry(BomHistoryActions.Divided, "55523", "2")
            End If
            AddHistoryLogEntryStandardValueRule(55523, rc, AssemblyID, InstructionID, , , BomHistoryActions.Divided, BomHistoryTargets.CurrentInstructionValue, "2")

        End If


        Return rc
    End Function

    ' Functions defined only to add InstructionValue elements to the history log
    Private Function GetWindowInstructionValue_Case28(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the lookup value for the Hardware Hinge Type answer and logs it as lookup rule
        ' 1660.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sValue As String
        Dim sRuleValue As String

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sValue = String.Empty
        sRuleValue = ""

        ' Begin formatting the current instruction by creating an IWindowInfo wrapper class
        Dim oWinInfo As New WindowInfo_WNAIV28(oWindow)

        ' These properties are set before CSRuleVariableValue receives oRule. The rule ID 1660
        ' matches the ID logged below, and the lookup ID 324 matches the attribute read here.
        oRule.SetMainProperties(1660, 0, 28, 0, 0, 0)

        ' Add an InstructionValue element to the history for this instruction
        If (True) Then
            oRule.SetLookupProperties(280, 324, "Hardware Hinge Type")
            sRuleValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HingeTypeAnswer", RuleVariableTypes.Question, oWinInfo.QV2_Hardware_HingeTypeAnswer, RuleSections.Hardware, "Hardware", "Hinge Type"))
            ' The question answer is the key into lookup attribute 324. The lookup result is
            ' returned as the value.
            sValue = DataAccess.LookupAttribute(sRuleValue, String.Empty, String.Empty, "324")
            GeneratedScriptValue = sValue
            AddHistoryLogEntryLookupTableRule(1660, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Hardware Hinge Type")

        End If

        Return GeneratedScriptValue
    End Function

    ' Functions defined only to add InstructionValue elements to the history log
    Private Function GetWindowInstructionValue_Case654(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Derives this assembly's value from the other Kick Panel assembly's width.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sCurrentValue As String
        'Declare variables to perform math functions within this rule
        Dim fResult As Single
        Dim fValue As Single

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sCurrentValue = String.Empty

        'Initialize variables to work with numeric values
        fResult = 0
        fValue = 0

        ' Add an InstructionValue element to the history for this instruction
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Only instruction 3 produces a value. Any other instruction returns the empty string.
        If (InstructionID = 3) Then
            '09122011: Retrieve the other Kick Panel's width 
            sCurrentValue = GetOtherAssemblyInstructionValue(oAttributes, "Kick Panel", "Kick Panel Width")
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryVirtualFunctionRule(55306, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Other Assembly Instruction Value", "Kick Panel", "Kick Panel Width")

            '09212011: Assign the value from KeyValues.txt to a variable
            sCurrentValue = ".78125"
            ' The other Kick Panel's width minus .78125. For example, 30 becomes 29.21875. An
            ' empty width turns into the 55307 error text.
            If FormatAsSingle(GeneratedScriptValue, fResult) Then
                If FormatAsSingle(sCurrentValue, fValue) Then
                    ' Perform Math as two single values
                    fResult = (fResult - fValue)
                    GeneratedScriptValue = SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    GeneratedScriptValue = sCurrentValue
                End If
            ElseIf (GeneratedScriptValue.Length = 0) Then
                GeneratedScriptValue = String.Format(Me.m_sError, "55307", "subtract from")
                AddHistoryLogEntry(BomHistoryActions.Subtracted, "55307", ".78125")
            End If
            AddHistoryLogEntryStandardValueRule(55307, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, ".78125")

        End If

        Return GeneratedScriptValue
    End Function

    Private Function GetWindowInstructionValue_Case653(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns the window's Panel Width dimension unchanged, logged as rule 55308.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sCurrentValue As String

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sCurrentValue = String.Empty

        ' Add an InstructionValue element to the history for this instruction
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is always true, so every call returns the Panel Width.
        If (True) Then
            sCurrentValue = GetWindowDimensionValue(oAttributes, "Panel Width")
            GeneratedScriptValue = sCurrentValue
            ' Add an InstructionValue element to the history for this instruction
            AddHistoryLogEntryVirtualFunctionRule(55308, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Dimension Value (Window)", "Panel Width")

        End If

        Return GeneratedScriptValue
    End Function


    ' Functions defined only to add InstructionValue elements to the history log
    Private Function GetWindowInstructionValue_Case428(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Builds one value through a chain of steps keyed on instruction, assembly, product type
        ' and question answers. A later step either works on the current value or discards it.
        ' When no step applies, the result is the empty string.
        Dim GeneratedScriptValue As String
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp   'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        'Local variables to store string values from KeyValues.txt 
        Dim sCurrentValue As String
        'Declare variables to perform math functions within this rule
        Dim fResult As Single
        Dim fValue As Single

        ' Initialize variables
        GeneratedScriptValue = String.Empty

        ' Format the current window
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp  'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp    'Issue 00674: Returning blank (UnitSKU) in History log whereas BOM shows correct value.

        '09012011: Initialize local variables
        sCurrentValue = String.Empty

        'Initialize variables to work with numeric values
        fResult = 0
        fValue = 0

        ' Begin formatting the current instruction by creating an IWindowInfo wrapper class
        Dim oWinInfo As New WindowInfo_WNAIV428(oWindow)

        ' Add an InstructionValue element to the history for this instruction
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (InstructionID = 23) Then
            sCurrentValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            GeneratedScriptValue = sCurrentValue
            ' Add an InstructionValue element to the history for this instruction
            AddHistoryLogEntryVirtualFunctionRule(24954, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Dimension Value (Window)", "Frame Height")

        End If

        ' The helper receives the value built so far and its result replaces it. For instruction
        ' 23 that is the Frame Height.
        If ((AssemblyID = 29) OrElse (AssemblyID = 48) OrElse (AssemblyID = 49) OrElse (AssemblyID = 164) OrElse (AssemblyID = 165) OrElse (AssemblyID = 166)) Then
            GeneratedScriptValue = GetWindowInstructionValue_Case428_R66004(AssemblyID, InstructionID, GeneratedScriptValue, oRule, oWinInfo, oAttributes)
        End If

        ' The rule properties are set before CSRuleVariableValue receives oRule. The rule ID here
        ' matches the ID logged for this step.
        oRule.SetMainProperties(61350, 49, 428, 0, 0, 0)
        ' Applies to any assembly and instruction, whatever value is current at this point. Frame
        ' Height 80 on instruction 23 becomes 79.75. An empty value becomes the 61350 error text
        ' instead.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, oWinInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Main, "Unit Type", "Swing Orientation")) = "Outswing") Then
            ' Add an InstructionValue element to the history for this instruction
            sCurrentValue = "0.25"

            If Me.FormatAsSingle(GeneratedScriptValue, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    ' Perform Math as two single values
                    fResult -= fValue
                    GeneratedScriptValue = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    GeneratedScriptValue = sCurrentValue
                End If
            ElseIf (GeneratedScriptValue.Length = 0) Then
                GeneratedScriptValue = String.Format(Me.m_sError, "61350", "subtract from")
                Me.AddHistoryLogEntry(BomHistoryActions.Subtracted, "61350", "0.25")
            End If
            Me.AddHistoryLogEntryStandardValueRule(61350, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, "0.25")

        End If

        If (AssemblyID = 13) Then
            GeneratedScriptValue = GetWindowInstructionValue_Case428_R73981(AssemblyID, InstructionID, GeneratedScriptValue, oRule, oWinInfo, oAttributes)
        End If

        ' This assignment overwrites everything computed above, including the outswing 0.25
        ' subtraction and any helper result.
        If (((AssemblyID = 80) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.TransomWindows)) OrElse ((AssemblyID = 125) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.SidelightWindows))) Then
            sCurrentValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            GeneratedScriptValue = sCurrentValue
            ' Add an InstructionValue element to the history for this instruction
            AddHistoryLogEntryVirtualFunctionRule(53837, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Dimension Value (Window)", "Frame Height")

        End If

        oRule.SetMainProperties(53839, 124, 428, 0, 0, 0)
        ' AndAlso stops early, so CSRuleVariableValue is evaluated only for assembly 79 on
        ' transoms or 124 on sidelights. The answer cannot equal both "Welded PVC" and "Wood", so
        ' at most one of this block and the next runs.
        If (((AssemblyID = 79) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.TransomWindows) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinInfo.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.Main, "Frame", "Transom Frame Material")) = "Welded PVC")) OrElse ((AssemblyID = 124) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.SidelightWindows) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinInfo.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.Main, "Frame", "Transom Frame Material")) = "Welded PVC"))) Then
            ' Add an InstructionValue element to the history for this instruction
            sCurrentValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryVirtualFunctionRule(53839, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Dimension Value (Window)", "Frame Width")

            ' Add an InstructionValue element to the history for this instruction
            oRule.SetMainProperties(53841, 124, 428, 0, 0, 0)
            ' With a Frame Width of 36, the result is 36 - 1.5 = 34.5.
            sCurrentValue = "1.5"

            If Me.FormatAsSingle(GeneratedScriptValue, fResult) Then
                If Me.FormatAsSingle(sCurrentValue, fValue) Then
                    ' Perform Math as two single values
                    fResult -= fValue
                    GeneratedScriptValue = Me.SingleToString(fResult)
                Else
                    ' Whole segment replaced with specified value
                    GeneratedScriptValue = sCurrentValue
                End If
            ElseIf (GeneratedScriptValue.Length = 0) Then
                GeneratedScriptValue = String.Format(Me.m_sError, "53841", "subtract from")
                Me.AddHistoryLogEntry(BomHistoryActions.Subtracted, "53841", "1.5")
            End If
            AddHistoryLogEntryStandardValueRule(53841, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Subtracted, BomHistoryTargets.CurrentInstructionValue, "1.5")

        End If

        ' Set even when the condition fails, so oRule keeps 53875 after this point.
        oRule.SetMainProperties(53875, 124, 428, 0, 0, 0)
        ' For Wood the width is taken from the current assembly's own Frame Width instruction, not
        ' the window dimension. It replaces whatever value came before.
        If (((AssemblyID = 79) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.TransomWindows) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinInfo.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.Main, "Frame", "Transom Frame Material")) = "Wood")) OrElse ((AssemblyID = 124) AndAlso (oWinInfo.iPType = WeltaRia.ProductTypes.SidelightWindows) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinInfo.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.Main, "Frame", "Transom Frame Material")) = "Wood"))) Then
            ' Add an InstructionValue element to the history for this instruction
            sCurrentValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            GeneratedScriptValue = sCurrentValue
            AddHistoryLogEntryVirtualFunctionRule(53875, GeneratedScriptValue, AssemblyID, InstructionID, , , BomHistoryActions.Assigned, BomHistoryTargets.CurrentInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")

        End If

        Return GeneratedScriptValue
    End Function

End Class
