' Computes the unit-type value for BOM instruction 538 by running a fixed chain of rules over one
' window and returning a single string. Each rule tests the assembly ID, and some rules also test
' answers read through CSRuleVariableValue from a per-instruction data object. A rule that fires
' either replaces the running result or adds a number to it or subtracts one from it. Later rules
' see, and may overwrite, what earlier ones produced, so the order of the blocks is the order of
' evaluation. Each rule that fires records its result, under its own rule number, through one of
' the AddHistoryLogEntry helpers.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case 538[Window Name is Value, Assembly Level] - Set UnitType = \\ Declare Variables: Stile Width, Frame Horizontal Width Offset, Frame Thickness, Wood Extension Type "

    ''' <summary>
    ''' Assemblies 13, 79 and 124 start from the overall width, or from the frame width for assembly
    ''' 13 with modular box-to-box mulling. The frame horizontal offset, looked up by frame
    ''' thickness, is subtracted, and a fixed amount may be added for painted wood extensions.
    ''' Assemblies 15, 16, 80 and 125 get the frame height only. Any other assembly ID passes every
    ''' test unmatched and returns an empty string. Example: assembly 79 with overall width 36,
    ''' looked-up offset 1.25 and a 1 5/8" frame to be painted gives 36 - 1.25 + 0.875 = 35.625
    ''' before SingleToString formats it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case538(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Running result shared by all rules. When it is empty, the subtract and add steps replace
        ' it with an error message instead of doing arithmetic.
        Dim sResultToReturn As String = String.Empty

        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get the wrapping.
        Wrapping = Window.ParentWrapping
        'Get the grille app.
        GrilleApp = Window.Grilleapp

        'Create a rule.
        Dim CurrentRule As New BOMRule
        'Fill in necessary information about the Window.
        CurrentRule.Window = Window
        ' The rule object is passed into every CSRuleVariableValue call below, together with the
        ' rule numbers set by SetMainProperties.
        CurrentRule.Wrapping = Wrapping
        CurrentRule.GrilleApp = GrilleApp

        Dim TempQueryValue As String
        Dim QueryValue As String = String.Empty
        ' Scratch numbers reused by every arithmetic rule. StileWidth is reloaded from the current
        ' result each time, and FrameHorizontalWidthOffset holds whatever operand the rule
        ' supplies, including the fixed 0.875 and 0.5, not only the looked-up offset.
        Dim StileWidth As Single = 0
        Dim FrameHorizontalWidthOffset As Single = 0

        'The next declarations are for Data Collection.  Note that they would also have been 
        'made when Query Values were checked for conditions, etc., so these declarations
        'would have been required regardless of any need for reporting intermediate results.
        TempQueryValue = ""

        'Create Data Collection Instance for bom instruction 538.
        Dim instructionData538 As WindowInfo_WNAIV538 = New WindowInfo_WNAIV538(Window)
        'Create a BOM lookup routine attributes class.
        Dim lookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Rule 44538 makes the three width-based assemblies begin with the overall width.
        ' Membership is tested as an OR chain on one flag, and the same flag variable is
        ' reassigned by every later rule.
        Dim UnitTypeBooleanAnswer0 As Boolean = (AssemblyID = 13)
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 79)
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 124)
        End If
        If UnitTypeBooleanAnswer0 Then
            QueryValue = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(lookupInfo))
            sResultToReturn = QueryValue
            AddHistoryLogEntryCustomFunctionRule(44538, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomSetAction, BomHistoryTargets.BomUnitType, "GetOverallWidth")
        End If
        ' The rule numbers are set before the condition is evaluated because the
        ' CSRuleVariableValue call in that condition receives CurrentRule.
        CurrentRule.SetMainProperties(57685, 124, 538, 0, 0, 0) ' Populate Rule instance with general information about this BOM rule.
        ' Rule 57685 applies only to assembly 13 with modular box-to-box mulling and replaces the
        ' overall width with the frame width. AndAlso skips the variable read for every other
        ' assembly.
        UnitTypeBooleanAnswer0 = (AssemblyID = 13 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Unit, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
        If UnitTypeBooleanAnswer0 Then
            QueryValue = Me.GetWindowDimensionValue(lookupInfo, "Frame Width")
            sResultToReturn = QueryValue
            AddHistoryLogEntryVirtualFunctionRule(57685, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomSetAction, BomHistoryTargets.BomUnitType, "Get Dimension Value (Window)", "Frame Width")
        End If
        CurrentRule.SetMainProperties(48358, 124, 538, 0, 0, 0) ' Populate Rule instance with general information about this BOM rule.
        UnitTypeBooleanAnswer0 = (AssemblyID = 13)
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 79)
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 124)
        End If
        If UnitTypeBooleanAnswer0 Then
            ' Rule 48358 looks up the offset in table 281, using the frame thickness answer as the
            ' key.
            CurrentRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")

            TempQueryValue = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Frame, "Frame", "Frame Thickness"))

            QueryValue = DataAccess.LookupAttribute(TempQueryValue, String.Empty, String.Empty, "281")
            'Attempt to apply SUBTRACT
            If FormatAsSingle(sResultToReturn, StileWidth) Then
                ' The subtraction happens only when both the current result and the lookup value
                ' parse. If the lookup text is not numeric, it replaces the result so that it
                ' reaches the caller and the history log.
                If FormatAsSingle(QueryValue, FrameHorizontalWidthOffset) Then
                    StileWidth = StileWidth - FrameHorizontalWidthOffset
                    sResultToReturn = SingleToString(StileWidth)
                Else
                    sResultToReturn = QueryValue
                End If
            Else
                ' A result that is non-numeric but not empty is kept unchanged. Only an empty
                ' result is replaced by the m_sError text naming the rule number and the
                ' operation.
                If sResultToReturn.Length = 0 Then
                    sResultToReturn = String.Format(m_sError, "48358", "subtract from")
                End If
            End If
            ' The entry is logged whichever branch ran, so the history records error text as well
            ' as numbers.
            AddHistoryLogEntryLookupTableRule(48358, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomLookupModifyAction, BomHistoryTargets.BomUnitType, "Frame Horizontal Width Offset")
        End If
        CurrentRule.SetMainProperties(44539, 0, 538, 0, 0, 0) ' Populate Rule instance with general information about this BOM rule.
        ' Rule 44539 adds 0.875 for 1 5/8" frames whose wood extension is to be painted. The same
        ' two-answer test is repeated for assemblies 13, 124 and 79, and each later test is tried
        ' only when the previous one failed.
        UnitTypeBooleanAnswer0 = (AssemblyID = 13 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 5/8""")
        UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 124 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 5/8""")
            UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 79 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 5/8""")
            UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        End If
        If UnitTypeBooleanAnswer0 Then
            ' The operand is a fixed literal, but it still goes through the same parse, fallback
            ' and empty-result error handling as the subtract step.
            QueryValue = "0.875"
            If FormatAsSingle(sResultToReturn, StileWidth) Then
                If FormatAsSingle(QueryValue, FrameHorizontalWidthOffset) Then
                    StileWidth = StileWidth + FrameHorizontalWidthOffset
                    sResultToReturn = SingleToString(StileWidth)
                Else
                    sResultToReturn = QueryValue
                End If
            Else
                If sResultToReturn.Length = 0 Then
                    sResultToReturn = String.Format(m_sError, "44539", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(44539, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomArithmeticModifyAction, BomHistoryTargets.BomUnitType, "0.875")
        End If
        ' Rule 44540 follows the same pattern as 44539 for 1 1/2" frames to be painted, adding 0.5
        ' to whatever value the earlier rules left.
        CurrentRule.SetMainProperties(44540, 0, 538, 0, 0, 0) ' Populate Rule instance with general information about this BOM rule.
        UnitTypeBooleanAnswer0 = (AssemblyID = 13 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 1/2""")
        UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 124 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 1/2""")
            UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 79 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV4_Frame_FrameThicknessAnswer, RuleSections.Unit, "Frame", "Frame Thickness")) = "1 1/2""")
            UnitTypeBooleanAnswer0 = (UnitTypeBooleanAnswer0 AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.BomAssembly, instructionData538.QV5_Frame_WoodExtensionTypeAnswer, RuleSections.Unit, "Frame", "Wood Extension Type")) = "To Be Painted")
        End If
        If UnitTypeBooleanAnswer0 Then
            QueryValue = "0.5"
            If FormatAsSingle(sResultToReturn, StileWidth) Then
                If FormatAsSingle(QueryValue, FrameHorizontalWidthOffset) Then
                    StileWidth = StileWidth + FrameHorizontalWidthOffset
                    sResultToReturn = SingleToString(StileWidth)
                Else
                    sResultToReturn = QueryValue
                End If
            Else
                If sResultToReturn.Length = 0 Then
                    sResultToReturn = String.Format(m_sError, "44540", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(44540, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomArithmeticModifyAction, BomHistoryTargets.BomUnitType, "0.5")
        End If
        ' Rule 44542 covers the height-based assemblies 15, 16, 80 and 125. None of the earlier
        ' rules tests these IDs, so for them the result is just the frame height read from the
        ' window dimensions.
        UnitTypeBooleanAnswer0 = (AssemblyID = 15)
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 16)
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 80)
        End If
        If Not UnitTypeBooleanAnswer0 Then
            UnitTypeBooleanAnswer0 = (AssemblyID = 125)
        End If
        If UnitTypeBooleanAnswer0 Then
            QueryValue = Me.GetWindowDimensionValue(lookupInfo, "Frame Height")
            sResultToReturn = QueryValue
            AddHistoryLogEntryVirtualFunctionRule(44542, sResultToReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomSetAction, BomHistoryTargets.BomUnitType, "Get Dimension Value (Window)", "Frame Height")
        End If

        ' Holds the value left by the last rule that fired, or an empty string when no rule
        ' matched the assembly ID.
        Return sResultToReturn
    End Function
#End Region '			'Case 538 - Set UnitType

    End Class        ' GeneratedScript_BillOfMaterials
