' Computes three window instruction values for a bill of materials, one method per case number,
' each returning the value as a string. Each method seeds a result from a question answer, another
' assembly's instruction or a custom BOM value. A chain of rules then either overwrites that
' result or combines it with a number, so the order of the rule blocks decides the outcome. Rule
' conditions read question answers through a BOMRule that carries the window, wrapping and grid,
' and whose rule id is set with SetMainProperties just before those reads. Every step that changes
' the result writes a BOM history entry holding the value after that step, and a value that fails
' to parse is carried forward as text rather than stopping the chain.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Framework.ErrorHandler
Imports WeltaRia.VSADataAccessInterface
Imports WeltaRia.VSALookupTable
Imports WeltaRia.VSADatabaseAccess

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the overall width unless a later rule replaces it. All three rules are plain
    ''' assignments, so the last rule whose condition holds supplies the value. For example, an
    ''' inswing unit whose sill is extended to sit brickmould and whose horn length is Custom ends
    ''' with the sill w/horn length, not the brickmould width.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case484(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim m_sReturnValue As String = String.Empty

        Dim m_objWindow As AWindow = SourceWindow
        Dim m_objWTAW As MIREVELWrapping = Nothing
        Dim m_objGrid As AGrilleApp = Nothing

        ' SourceWindow must not be Nothing, since both properties are read from it here and handed
        ' to the BOMRule below.
        m_objWTAW = m_objWindow.ParentWrapping
        m_objGrid = m_objWindow.Grilleapp

        'Create instance of BOM Rule object
        'This will be used to write details to the BOM History
        Dim m_objBOMRule As New BOMRule
        ' The BOMRule is created fresh on each call, so the rule ids set on it by
        ' SetMainProperties belong to this case only.
        m_objBOMRule.Window = m_objWindow
        m_objBOMRule.Wrapping = m_objWTAW
        m_objBOMRule.GrilleApp = m_objGrid

        'Declare Variables
        Dim m_sTemp As String = String.Empty

        'Variables for use in numerical rules
        Dim m_fCurVal As Single
        Dim m_fLookupVal As Single

        'Collapse the collection object
        With New WindowInfo_WNAIV484(m_objWindow)
            'Create lookup attributes variable
            Dim m_objLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            ' The seed rule has no condition and always runs, so the result starts from
            ' GetOverallWidth before any override.
            If True Then
                'Get Window dimensions
                m_sTemp = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(m_objLookupAttributes))
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryCustomFunctionRule(28340, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GetOverallWidth")
            End If

            ' Makes rule 43749 the current rule on the BOMRule before the question reads in its
            ' condition.
            m_objBOMRule.SetMainProperties(43749, 0, 484, 0, 0, 0)
            ' AndAlso binds tighter than OrElse, so this reads as (Inswing and sill extended to
            ' sit brickmould) or (Inswing and horn length flush with brickmould). The swing
            ' orientation may be read twice.
            If CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question_Current, .QV2_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso _
            CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV4_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.Question_Current, .QV4_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.None, "Frame", "Sill Extended to sit brickmould")) = "Sill extended to sit brickmould" _
            OrElse _
            CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question_Current, .QV2_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso _
            CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV5_Frame_SillHornLengthAnswer", RuleVariableTypes.Question_Current, .QV5_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Flush with brickmould" Then

                'Get Brickmould Width (tip to tip)
                m_sTemp = GetWindowQuestionCurrentFloatValue(m_objLookupAttributes, "Frame", "Brickmould Width (tip to tip)")
                ' Replaces the overall width outright with the answer text as returned, so a
                ' non-numeric answer becomes the result.
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(43749, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", "Frame", "Brickmould Width (tip to tip)")
            End If

            m_objBOMRule.SetMainProperties(28376, 0, 484, 0, 0, 0)
            ' This rule is checked after rule 43749, so a Custom horn length wins over the
            ' brickmould width when both conditions match.
            If CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV5_Frame_SillHornLengthAnswer", RuleVariableTypes.Question_Current, .QV5_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Custom" Then

                'Get Sill w/Horn Length (tip to tip)
                m_sTemp = GetWindowQuestionCurrentFloatValue(m_objLookupAttributes, "Frame", "Sill w/Horn Length (tip to tip)")
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(28376, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", "Frame", "Sill w/Horn Length (tip to tip)")
            End If

        End With

        Return m_sReturnValue

    End Function

    ''' <summary>
    ''' Starts from the base jamb depth. When custom condition A14I958C5 holds, it replaces that
    ''' with exterior sill extension minus sill depth plus actual jamb depth, and a Handicapped sill
    ''' then adds 0.75. For example, 2.5 - 1.25 + 4.5625 gives 5.8125, or 6.5625 with a Handicapped
    ''' sill.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case530(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim m_sReturnValue As String = String.Empty

        Dim m_objWindow As AWindow = SourceWindow
        Dim m_objWTAW As MIREVELWrapping = Nothing
        Dim m_objGrid As AGrilleApp = Nothing

        m_objWTAW = m_objWindow.ParentWrapping
        m_objGrid = m_objWindow.Grilleapp

        'Create instance of BOM Rule object
        'This will be used to write details to the BOM History
        Dim m_objBOMRule As New BOMRule
        m_objBOMRule.Window = m_objWindow
        m_objBOMRule.Wrapping = m_objWTAW
        m_objBOMRule.GrilleApp = m_objGrid

        'Declare Variables
        Dim m_sTemp As String = String.Empty

        'Variables for use in numerical rules
        Dim m_fCurVal As Single = 0
        Dim m_fLookupVal As Single = 0

        'Collapse the collection object
        With New WindowInfo_WNAIV530(m_objWindow)
            'Create lookup attributes variable
            Dim m_objLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            ' Seed rule 49102 always runs, so the result is never empty going into the conditional
            ' rules unless the answer itself is empty.
            If True Then
                'Get Base Jamb Depth
                m_sTemp = GetWindowQuestionCurrentFloatValue(m_objLookupAttributes, "Frame", "Base Jamb Depth")
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(49102, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")
            End If

            ' The custom condition result is cached on the per-call WindowInfo object. The NotSet
            ' flag is cleared after the first evaluation, so any later check in this call reuses
            ' the stored Boolean instead of calling CustomCondition again.
            If .CFNotSet_A14I958C5 Then
                .CF_A14I958C5 = CustomCondition("A14I958C5", New CustomBOMValueConditionParam(m_objLookupAttributes))
                .CFNotSet_A14I958C5 = False
            End If
            If .CF_A14I958C5 Then

                'Get Exterior Sill Extension
                m_sTemp = GetOtherAssemblyInstructionValue(m_objLookupAttributes, "Current Assembly", "Exterior Sill Extension")
                ' Overwrites the base jamb depth entirely, and the subtraction and addition below
                ' work on this new value.
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(73611, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Sill Extension")

                'Get Sill Depth
                m_sTemp = GetWindowQuestionCurrentFloatValue(m_objLookupAttributes, "Frame", "Sill Depth")

                ' If both strings parse as Single, the difference is stored back as text. If only
                ' the sill depth fails to parse, its text becomes the result. If the current value
                ' fails to parse, it is kept as is, unless it is empty, in which case m_sError is
                ' filled with the rule number and the verb.
                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal - m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73612", "subtract from")
                End If

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(73612, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", "Frame", "Sill Depth")

                'Get Actual Jamb Depth
                m_sTemp = CustomBOMValue("GetActualJambDepth", New CustomBOMValueParam(m_objLookupAttributes))

                ' Same pattern with addition. A non-numeric text left by the previous step passes
                ' through here unchanged.
                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal + m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73613", "add to")
                End If

                'Write BOM Log History
                AddHistoryLogEntryCustomFunctionRule(73613, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "GetActualJambDepth")
            End If

            ' Runs whether or not A14I958C5 held, so the 0.75 may be added either to the base jamb
            ' depth or to the computed depth.
            m_objBOMRule.SetMainProperties(60100, 0, 530, 0, 0, 0)
            If CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question_Current, .QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped" Then

                'Add 0.75"
                m_sTemp = "0.75"

                ' The operand is the literal "0.75", so only a current value that fails to parse
                ' can stop the addition.
                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal + m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "60100", "add to")
                End If

                'Write BOM Log History
                AddHistoryLogEntryStandardValueRule(60100, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "0.75")
            End If

        End With

        Return m_sReturnValue

    End Function

    ''' <summary>
    ''' Starts with the sill horn length minus the overall width and adds one of two
    ''' frame-thickness-based offsets, chosen by the sill type and two custom conditions. It then
    ''' always halves the total. For example, a horn length of 40 and a width of 36 give 4; taking
    ''' the second branch with a table value of 1.25 gives 4 + 1.25 + 1.25 + 0.1875 = 6.6875, which
    ''' is halved to 3.34375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case529(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Accumulator that every rule below reads and rewrites in turn.
        Dim m_sReturnValue As String = String.Empty

        Dim m_objWindow As AWindow = SourceWindow
        Dim m_objWTAW As MIREVELWrapping = Nothing
        Dim m_objGrid As AGrilleApp = Nothing

        m_objWTAW = m_objWindow.ParentWrapping
        m_objGrid = m_objWindow.Grilleapp

        'Create instance of BOM Rule object
        'This will be used to write details to the BOM History
        Dim m_objBOMRule As New BOMRule
        m_objBOMRule.Window = m_objWindow
        m_objBOMRule.Wrapping = m_objWTAW
        m_objBOMRule.GrilleApp = m_objGrid

        'Declare Variables
        Dim m_sTemp As String = String.Empty

        'Variables for use in numerical rules
        Dim m_fCurVal As Single = 0
        Dim m_fLookupVal As Single = 0

        'Variables for use in Lookup Tables
        Dim m_sLookup As String = ""

        'Variable for use in rule conditions
        Dim m_bCondition As Boolean

        'Collapse the collection object
        With New WindowInfo_WNAIV529(m_objWindow)
            'Create lookup attributes variable
            Dim m_objLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            ' Seed rule 43766 always runs, and the overall width is subtracted from the sill horn
            ' length in the same block.
            If True Then
                'Get Sill horn Length
                m_sTemp = GetOtherAssemblyInstructionValue(m_objLookupAttributes, "Current Assembly", "Sill horn Length")
                m_sReturnValue = m_sTemp

                'Write BOM Log History
                AddHistoryLogEntryVirtualFunctionRule(43766, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Sill horn Length")

                'Get Overall Width
                m_sTemp = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(m_objLookupAttributes))

                ' If the overall width does not parse, its text becomes the result. If the horn
                ' length does not parse, it is kept, and when it is empty an error naming rule
                ' 43767 is built instead.
                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal - m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "43767", "subtract from")
                End If

                'Write BOM Log History
                AddHistoryLogEntryCustomFunctionRule(43767, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instruction, "GetOverallWidth")
            End If

            ' Rule 73606 applies only when the sill is not Handicapped and both A14I958C4 and
            ' A14I958C6 are false. A14I958C6 is evaluated only once A14I958C4 has proved false.
            m_objBOMRule.SetMainProperties(73606, 0, 529, 0, 0, 0)
            If Not CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question_Current, .QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped" Then
                ' Caching A14I958C4 on the WindowInfo object lets rule 73607 below reuse it
                ' without a second CustomCondition call.
                If .CFNotSet_A14I958C4 Then
                    .CF_A14I958C4 = CustomCondition("A14I958C4", New CustomBOMValueConditionParam(m_objLookupAttributes))
                    .CFNotSet_A14I958C4 = False
                End If
                If Not .CF_A14I958C4 Then
                    If .CFNotSet_A14I958C6 Then
                        .CF_A14I958C6 = CustomCondition("A14I958C6", New CustomBOMValueConditionParam(m_objLookupAttributes))
                        .CFNotSet_A14I958C6 = False
                    End If
                    If Not .CF_A14I958C6 Then

                        ' Records the lookup table for this rule. Table 281 is also the table id
                        ' passed to LookupAttribute, with the frame thickness answer as the only
                        ' key part.
                        m_objBOMRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")

                        'Build Lookup Key from Lookup Components
                        m_sLookup = CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.Question_Current, .QV3_Frame_FrameThicknessAnswer, RuleSections.LookupTable, "Frame", "Frame Thickness"))

                        'Perform Lookup
                        m_sTemp = DataAccess.LookupAttribute(m_sLookup, String.Empty, String.Empty, "281")

                        ' Adds the looked-up offset. If LookupAttribute returns text that does not
                        ' parse, that text becomes the result.
                        If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                            If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                                m_fCurVal = m_fCurVal + m_fLookupVal
                                m_sReturnValue = SingleToString(m_fCurVal)
                            Else
                                m_sReturnValue = m_sTemp
                            End If
                        Else
                            If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73606", "add to")
                        End If

                        'Write BOM Log History
                        AddHistoryLogEntryLookupTableRule(73606, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "Frame Horizontal Width Offset")

                    End If
                End If
            End If

            ' Rule 73607's condition is built in steps as (not Handicapped and A14I958C4) or (not
            ' Handicapped and A14I958C6). For a non-Handicapped sill this is exactly the case in
            ' which rule 73606 did not run, so at most one of the two offsets is applied, and
            ' neither for a Handicapped sill.
            m_objBOMRule.SetMainProperties(73607, 0, 529, 0, 0, 0)
            m_bCondition = Not CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question_Current, .QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped"
            If m_bCondition Then
                ' When the sill type reads the same as in rule 73606, A14I958C4 is already cached
                ' here and CustomCondition is not called again.
                If .CFNotSet_A14I958C4 Then
                    .CF_A14I958C4 = CustomCondition("A14I958C4", New CustomBOMValueConditionParam(m_objLookupAttributes))
                    .CFNotSet_A14I958C4 = False
                End If
                m_bCondition = .CF_A14I958C4
            End If
            ' Reached only when the first half was false. The sill type is read again before
            ' falling back to A14I958C6.
            If Not m_bCondition Then
                m_bCondition = Not CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question_Current, .QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped"
                If m_bCondition Then
                    If .CFNotSet_A14I958C6 Then
                        .CF_A14I958C6 = CustomCondition("A14I958C6", New CustomBOMValueConditionParam(m_objLookupAttributes))
                        .CFNotSet_A14I958C6 = False
                    End If
                    m_bCondition = .CF_A14I958C6
                End If
            End If

            If m_bCondition Then

                ' Uses table 325 with the same frame thickness key that rule 73606 used for table
                ' 281.
                m_objBOMRule.SetLookupProperties(281, 325, "Frame Thickness Numeric")

                'Build Lookup Key from Lookup Components
                m_sLookup = CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.Question_Current, .QV3_Frame_FrameThicknessAnswer, RuleSections.LookupTable, "Frame", "Frame Thickness"))

                'Perform Lookup
                m_sTemp = DataAccess.LookupAttribute(m_sLookup, String.Empty, String.Empty, "325")

                ' Adds the table 325 value to the difference from the seed rule.
                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal + m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73607", "add to")
                End If

                'Write BOM Log History
                AddHistoryLogEntryLookupTableRule(73607, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "Frame Thickness Numeric")

                ' Rule 73608 repeats the same lookup and addition under its own rule number, so
                ' the table value is added twice in total and two history entries are written.
                ' Each rule sets its own id on the shared BOMRule before its question read.
                m_objBOMRule.SetMainProperties(73608, 0, 529, 0, 0, 0)
                m_objBOMRule.SetLookupProperties(281, 325, "Frame Thickness Numeric")

                'Build Lookup Key from Lookup Components
                m_sLookup = CSRuleVariableValue(m_objBOMRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.Question_Current, .QV3_Frame_FrameThicknessAnswer, RuleSections.LookupTable, "Frame", "Frame Thickness"))

                'Perform Lookup
                m_sTemp = DataAccess.LookupAttribute(m_sLookup, String.Empty, String.Empty, "325")

                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal + m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73608", "add to")
                End If

                'Write BOM Log History
                AddHistoryLogEntryLookupTableRule(73608, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "Frame Thickness Numeric")

                ' Rule 73609 adds the fixed 0.1875 with no further condition inside this branch.
                m_objBOMRule.SetMainProperties(73609, 0, 529, 0, 0, 0)

                'Add 0.1875"
                m_sTemp = "0.1875"

                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal + m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "73609", "add to")
                End If

                'Write BOM Log History
                AddHistoryLogEntryStandardValueRule(73609, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "0.1875")

            End If

            ' Rule 43769 always runs and halves whatever the branches produced. The divisor is the
            ' literal 2, so it is never zero, and a non-numeric result is passed through
            ' undivided.
            If True Then

                'Divide by 2"
                m_sTemp = "2"

                If FormatAsSingle(m_sReturnValue, m_fCurVal) Then
                    If FormatAsSingle(m_sTemp, m_fLookupVal) Then
                        m_fCurVal = m_fCurVal / m_fLookupVal
                        m_sReturnValue = SingleToString(m_fCurVal)
                    Else
                        m_sReturnValue = m_sTemp
                    End If
                Else
                    If m_sReturnValue.Length = 0 Then m_sReturnValue = String.Format(m_sError, "43769", "divide by")
                End If

                'Write BOM Log History
                AddHistoryLogEntryStandardValueRule(43769, m_sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Instruction, "2")
            End If

        End With

        Return m_sReturnValue

    End Function

End Class
