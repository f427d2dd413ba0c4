' Computes bill-of-materials instruction values for a window, with one function per instruction
' case. Each function keeps a running string result and runs a fixed sequence of rules over it. A
' rule's condition can be an assembly ID match, a configuration answer read through
' CSRuleVariableValue, or a custom condition whose result is cached on the window-info object.
' When the condition holds, the rule sets, adds to, subtracts from or appends to the result, then
' writes a history entry. Rules run in order, so later rules see and may overwrite earlier
' results. Before a rule reads an answer, SetMainProperties stamps that rule's IDs on the shared
' oRule. Case 439 hands groups of rules to helper functions that take the current result and
' return the new one.
Imports System.Math
Imports WeltaRia
Imports WeltaRia.CodeBase
Imports WeltaRia.DataAccess
Imports WeltaRia.Utils
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Conditions & Lookup Rules "

    ''' <summary>
    ''' Builds a numeric value from configuration answers. Assembly IDs 15, 16, 29, 48, 49 and 164
    ''' to 166 start from Frame Height decreased by 2.0625. Then 0.75 is added for a low profile
    ''' sill and 0.4375 is subtracted for magnetic weatherstrip. The assembly sets tested by the Set
    ''' rules do not overlap, so at most one of them fires. Example for assembly 15 with a low
    ''' profile sill, if the decrease yields "40": 40 + 0.75 = 40.75.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case429(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Generated Function to manipulate the BOM
        Dim sOutput As String = String.Empty
        ' Shared rule context holding the window, its wrapping and the app; every answer lookup in
        ' this function passes it to CSRuleVariableValue after SetMainProperties has set the
        ' current rule's IDs.
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim op As AWindow = SourceWindow
        Dim ow As MIREVELWrapping = Nothing
        Dim oappRef As AGrilleApp = Nothing
        ' tSingle holds the running result parsed as a number, and tV holds the parsed operand of
        ' the current Add or Subtract rule.
        Dim tSingle As Single
        Dim tV As Single

        ow = op.ParentWrapping
        oappRef = op.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = op
        oRule.Wrapping = ow
        oRule.GrilleApp = oappRef
        Dim FormulaString As String = String.Empty
        'Initialize Data in case rules do not set it
        tSingle = CSng(0)
        tV = CSng(0)

        ''BOM FORMULA
        ''Frame Height
        Dim winProps As New WindowInfo_WNAIV429(op)
        ' Bundles the window and assembly ID for the lookup routines such as
        ' DecreaseWindowDimensionValue and GetOtherAssemblyInstructionValue.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim boolResult As Boolean

        '*Null Condition*
        boolResult = AssemblyID = 15
        If Not boolResult Then boolResult = AssemblyID = 16
        If Not boolResult Then boolResult = AssemblyID = 48
        If Not boolResult Then boolResult = AssemblyID = 29
        If Not boolResult Then boolResult = AssemblyID = 49
        If Not boolResult Then boolResult = AssemblyID = 164
        If Not boolResult Then boolResult = AssemblyID = 165
        If Not boolResult Then boolResult = AssemblyID = 166
        If boolResult Then
            '*Action Formula*
            'Decrease Dimension Value (Window)
            FormulaString = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2.0625")
            ' A Set rule replaces the whole running result instead of combining with it.
            sOutput = FormulaString

            ' Logged after the result is assigned, so the history records the value this rule
            ' produced.
            AddHistoryLogEntryVirtualFunctionRule(24852, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Decrease Dimension Value (Window)", "Frame Height", "2.0625")
        End If

        ' Must run before the condition below, because CSRuleVariableValue reads the answer
        ' through oRule and the IDs identify rule 51831.
        oRule.SetMainProperties(51831, 0, 429, 0, 0, 0)

        '*Action Condition*
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV2_Frame_SillTypeAnswer, _
            RuleSections.Definition, _
            "Frame", "Sill Type")) = "Low Profile Sill"
        If boolResult Then
            '*Action Formula*
            'Add Value
            FormulaString = "0.75"
            ' The add happens only if the current result parses as a number. If the operand fails
            ' to parse, the operand replaces the result. If the result is empty, the error
            ' template m_sError is filled with the rule ID and verb. A non-empty result that does
            ' not parse is left as it was.
            If FormatAsSingle(sOutput, tSingle) Then
                If FormatAsSingle(FormulaString, tV) Then
                    ' Example: a running result of 40 becomes 40 + 0.75 = 40.75 before being
                    ' turned back into text.
                    tSingle = tSingle + tV
                    sOutput = SingleToString(tSingle)
                Else
                    sOutput = FormulaString
                End If
            ElseIf sOutput.Length = 0 Then
                ' An empty result here means no earlier rule set a base value for this assembly,
                ' so there is nothing to add to.
                sOutput = String.Format(m_sError, "51831", "add to")
            End If

            AddHistoryLogEntryStandardValueRule(51831, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0.75")
        End If

        oRule.SetMainProperties(51832, 0, 429, 0, 0, 0)

        '*Action Condition*
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_WeatherstripAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV3_Frame_WeatherstripAnswer, _
            RuleSections.Definition, _
            "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
        If boolResult Then
            '*Action Formula*
            'Subtract Value
            FormulaString = "0.4375"
            ' Same parse-and-combine pattern as the Add rule, but with subtraction; the error text
            ' uses "subtract from" as the verb.
            If FormatAsSingle(sOutput, tSingle) Then
                If FormatAsSingle(FormulaString, tV) Then
                    ' Example: 40.75 - 0.4375 = 40.3125. These are binary fractions, so Single
                    ' holds them exactly.
                    tSingle = tSingle - tV
                    sOutput = SingleToString(tSingle)
                Else
                    sOutput = FormulaString
                End If
            ElseIf sOutput.Length = 0 Then
                sOutput = String.Format(m_sError, "51832", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(51832, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0.4375")
        End If

        '*Null Condition*
        boolResult = AssemblyID = 79
        If Not boolResult Then boolResult = AssemblyID = 124
        If boolResult Then
            '*Action Formula*
            'Get Other Assembly Instruction Value
            FormulaString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            sOutput = FormulaString

            AddHistoryLogEntryVirtualFunctionRule(52044, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")
        End If

        '*Null Condition*
        boolResult = AssemblyID = 80
        If Not boolResult Then boolResult = AssemblyID = 125
        If boolResult Then
            '*Action Formula*
            'Get Other Assembly Instruction Value
            FormulaString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            sOutput = FormulaString

            AddHistoryLogEntryVirtualFunctionRule(52053, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Height")
        End If

        '*Null Condition*
        boolResult = AssemblyID = 138
        If boolResult Then
            '*Action Formula*
            'Decrease Dimension Value (Window)
            FormulaString = DecreaseWindowDimensionValue(oAttributes, "Panel Width", ".875")
            sOutput = FormulaString

            AddHistoryLogEntryVirtualFunctionRule(55310, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Decrease Dimension Value (Window)", "Panel Width", ".875")
        End If

        ' Rule 80183 needs both Outswing and a Standard sill. AndAlso skips the sill lookup when
        ' the swing is not Outswing. The sill answer is compared to a different string than in
        ' rule 51831, so both rules cannot fire on the same answer.
        oRule.SetMainProperties(80183, 0, 429, 0, 0, 0)

        '*Action Condition*
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV5_UnitType_SwingOrientationAnswer, _
            RuleSections.Definition, _
            "Unit Type", "Swing Orientation")) = "Outswing" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV2_Frame_SillTypeAnswer, _
            RuleSections.Definition, _
            "Frame", "Sill Type")) = "Standard"
        If boolResult Then
            '*Action Formula*
            'Subtract Value
            FormulaString = "1.0625"
            If FormatAsSingle(sOutput, tSingle) Then
                If FormatAsSingle(FormulaString, tV) Then
                    tSingle = tSingle - tV
                    sOutput = SingleToString(tSingle)
                Else
                    sOutput = FormulaString
                End If
            ElseIf sOutput.Length = 0 Then
                sOutput = String.Format(m_sError, "80183", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(80183, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, "1.0625")
        End If

        ' The result can be empty if no rule matched, a number in text form, or the error text
        ' from an adjustment rule that had no base value.
        Return sOutput
    End Function
    ''' <summary>
    ''' Builds a text code instead of a number. It starts with a lookup on the weatherstrip answer,
    ''' then picks one helper group by mulling construction method. It may append -LT or -RT, may
    ''' replace the result with FX, and may finish with helpers for specific assembly pairs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Generated Function to manipulate the BOM
        Dim sOutput As String = String.Empty
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim op As AWindow = SourceWindow
        Dim ow As MIREVELWrapping = Nothing
        Dim oappRef As AGrilleApp = Nothing
        ' Holds the raw weatherstrip answer used as the lookup key.
        Dim sValueTemp As String

        ow = op.ParentWrapping
        oappRef = op.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = op
        oRule.Wrapping = ow
        oRule.GrilleApp = oappRef
        Dim FormulaString As String = String.Empty
        'Initialize Data in case rules do not set it
        sValueTemp = String.Empty

        ''BOM FORMULA
        ''Channel 3 Length (TP)

        Dim winProps As New WindowInfo_WNAIV439(op)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim boolResult As Boolean

        '*Null Condition*
        oRule.SetMainProperties(43012, 0, 439, 0, 0, 0)
        ' Unconditional rule: the weatherstrip code lookup runs for every assembly and gives the
        ' starting result.
        boolResult = True
        If boolResult Then
            '*Action Set Properties*
            oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
            '*Action Formula*
            'Lookup Table
            sValueTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV2_Frame_WeatherstripAnswer, _
                RuleSections.Properties, _
                "Frame", "Weatherstrip"))
            ' Me is cast to VSAPKLibrary to reach its DataAccess; the cast throws at run time if
            ' the instance is not of that type. The "321" argument matches the second value given
            ' to SetLookupProperties.
            FormulaString = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(sValueTemp, String.Empty, String.Empty, "321")
            sOutput = FormulaString

            AddHistoryLogEntryLookupTableRule(43012, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Frame Weatherstrip Code")
        End If

        ' Rules 57736 and 57739 test the same mulling answer with opposite comparisons, so one
        ' helper group runs for Box to Box - Modular and the other for every other answer.
        oRule.SetMainProperties(57736, 0, 0, 0, 0, 0)

        '*Action Condition*
        boolResult = Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
            RuleSections.Definition, _
            "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
        If boolResult Then
            ' The helper receives the running result and returns the updated one, so its rules
            ' build on the weatherstrip code set above.
            sOutput = GetWindowInstructionValue_Case439_R57736(AssemblyID, InstructionID, sOutput, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(57739, 0, 0, 0, 0, 0)

        '*Action Condition*
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
            RuleSections.Definition, _
            "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
        If boolResult Then
            sOutput = GetWindowInstructionValue_Case439_R57739(AssemblyID, InstructionID, sOutput, oRule, winProps, oAttributes)
        End If

        '*Null Condition*
        boolResult = AssemblyID = 15
        If boolResult Then
            '*Action Formula*
            'Add Value
            FormulaString = "-LT"
            sOutput = sOutput & FormulaString

            AddHistoryLogEntryStandardValueRule(44562, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "-LT")
        End If

        '*Null Condition*
        boolResult = AssemblyID = 16
        If boolResult Then
            '*Action Formula*
            'Add Value
            FormulaString = "-RT"
            ' Appending keeps the existing code, unlike a Set rule; an empty result becomes just
            ' "-RT".
            sOutput = sOutput & FormulaString

            AddHistoryLogEntryStandardValueRule(44563, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "-RT")
        End If

        ' Rule 44572 is a chain of alternatives joined by OR: each block runs only while
        ' boolResult is still False. Inside a block, the nested Ifs act as AND, so each custom
        ' condition is checked only if the earlier tests in that block passed.
        oRule.SetMainProperties(44572, 0, 439, 0, 0, 0)

        '*Action Condition*
        boolResult = AssemblyID = 15 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
            RuleSections.Definition, _
            "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
        If boolResult Then
            ' Custom conditions are evaluated lazily and cached on winProps: the CFNotSet flag is
            ' cleared after the first call. A11I517C1, for example, is tested in two blocks but
            ' CustomCondition runs at most once for this winProps.
            If winProps.CFNotSet_A11I519Cfd Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            boolResult = winProps.CF_A11I519Cfd
        End If
        If Not boolResult Then
            ' For assembly 16 outside modular mulling, each block pairs an A11I517Cn condition
            ' with a matching A11I5xxCfd condition, with n from 1 to 4.
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                boolResult = winProps.CF_A11I517C1
            End If
            If boolResult Then
                If winProps.CFNotSet_A11I519Cfd Then
                    winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I519Cfd = False
                End If
                boolResult = winProps.CF_A11I519Cfd
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                boolResult = winProps.CF_A11I517C2
            End If
            If boolResult Then
                If winProps.CFNotSet_A11I520Cfd Then
                    winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cfd = False
                End If
                boolResult = winProps.CF_A11I520Cfd
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                boolResult = winProps.CF_A11I517C3
            End If
            If boolResult Then
                If winProps.CFNotSet_A11I521Cfd Then
                    winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cfd = False
                End If
                boolResult = winProps.CF_A11I521Cfd
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                boolResult = winProps.CF_A11I517C4
            End If
            If boolResult Then
                If winProps.CFNotSet_A11I522Cfd Then
                    winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfd = False
                End If
                boolResult = winProps.CF_A11I522Cfd
            End If
        End If
        If Not boolResult Then
            ' Any window of the ptORIECart product type matches, whatever its assembly or answers.
            boolResult = winProps.iPType = ProductTypes.ptORIECart
        End If
        If Not boolResult Then
            ' Direct set sidelites qualify only with Box to Box - Modular mulling and a sidelite
            ' option that is answered and is neither Steel Sidelite nor PVC Direct Set. AndAlso
            ' stops at the first failing test.
            boolResult = (winProps.iPType = ProductTypes.PTDirectSetSidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set")
        End If
        If Not boolResult Then
            ' Assembly 15 qualifies when slab 1 has a custom cut width.
            boolResult = AssemblyID = 15
            If boolResult Then
                If winProps.CFNotSet_IsSlab1CustomCutWidth Then
                    winProps.CF_IsSlab1CustomCutWidth = CustomCondition("IsSlab1CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab1CustomCutWidth = False
                End If
                boolResult = winProps.CF_IsSlab1CustomCutWidth
            End If
        End If
        If Not boolResult Then
            ' For assembly 16 outside modular mulling, these blocks pair each A11I517Cn condition
            ' with the custom-cut-width check for slab n, with n from 1 to 4.
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                boolResult = winProps.CF_A11I517C1
            End If
            If boolResult Then
                If winProps.CFNotSet_IsSlab1CustomCutWidth Then
                    winProps.CF_IsSlab1CustomCutWidth = CustomCondition("IsSlab1CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab1CustomCutWidth = False
                End If
                boolResult = winProps.CF_IsSlab1CustomCutWidth
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                boolResult = winProps.CF_A11I517C2
            End If
            If boolResult Then
                If winProps.CFNotSet_IsSlab2CustomCutWidth Then
                    winProps.CF_IsSlab2CustomCutWidth = CustomCondition("IsSlab2CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab2CustomCutWidth = False
                End If
                boolResult = winProps.CF_IsSlab2CustomCutWidth
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                boolResult = winProps.CF_A11I517C3
            End If
            If boolResult Then
                If winProps.CFNotSet_IsSlab3CustomCutWidth Then
                    winProps.CF_IsSlab3CustomCutWidth = CustomCondition("IsSlab3CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab3CustomCutWidth = False
                End If
                boolResult = winProps.CF_IsSlab3CustomCutWidth
            End If
        End If
        If Not boolResult Then
            boolResult = AssemblyID = 16 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", _
                RuleVariableTypes.Answer, _
                winProps.QV4_UnitType_MullingConstructionMethodAnswer, _
                RuleSections.Definition, _
                "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            If boolResult Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                boolResult = winProps.CF_A11I517C4
            End If
            If boolResult Then
                If winProps.CFNotSet_IsSlab4CustomCutWidth Then
                    winProps.CF_IsSlab4CustomCutWidth = CustomCondition("IsSlab4CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab4CustomCutWidth = False
                End If
                boolResult = winProps.CF_IsSlab4CustomCutWidth
            End If
        End If
        If boolResult Then
            '*Action Formula*
            'Add Value
            FormulaString = "FX"
            ' FX replaces the whole result, including any -LT or -RT suffix and the looked-up code
            ' built earlier.
            sOutput = FormulaString

            AddHistoryLogEntryStandardValueRule(44572, sOutput, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "FX")
        End If

        '*Null Condition*
        boolResult = AssemblyID = 29
        If Not boolResult Then boolResult = AssemblyID = 164
        If boolResult Then
            ' Assemblies 29 and 164 share one helper group, 48 and 165 the next, and 49 and 166
            ' the last; these pairs do not overlap, so at most one group runs.
            sOutput = GetWindowInstructionValue_Case439_R62037(AssemblyID, InstructionID, sOutput, oRule, winProps, oAttributes)
        End If

        '*Null Condition*
        boolResult = AssemblyID = 48
        If Not boolResult Then boolResult = AssemblyID = 165
        If boolResult Then
            sOutput = GetWindowInstructionValue_Case439_R62049(AssemblyID, InstructionID, sOutput, oRule, winProps, oAttributes)
        End If

        '*Null Condition*
        boolResult = AssemblyID = 49
        If Not boolResult Then boolResult = AssemblyID = 166
        If boolResult Then
            sOutput = GetWindowInstructionValue_Case439_R62071(AssemblyID, InstructionID, sOutput, oRule, winProps, oAttributes)
        End If

        Return sOutput
    End Function
    ''' <summary>
    ''' Helper group for non-modular mulling. It threads rc through up to four sub-rules in a fixed
    ''' order, and each sub-rule receives the value the previous one left. winProps is the caller's
    ''' instance, so cached custom conditions are shared with rule 44572 and later rules.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R57736(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        '*Null Condition*
        Dim boolResult As Boolean = AssemblyID = 15
        ' Assemblies 15 and 16 each get their own sub-rule; only one of the two can run.
        If boolResult Then rc = GetWindowInstructionValue_Case439_R62079(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        '*Null Condition*
        boolResult = AssemblyID = 16
        If boolResult Then rc = GetWindowInstructionValue_Case439_R62080(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        '*Null Condition*
        If winProps.CFNotSet_ICAP28 Then
            winProps.CF_ICAP28 = CustomCondition("ICAP28", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ICAP28 = False
        End If
        boolResult = winProps.CF_ICAP28
        If boolResult Then rc = GetWindowInstructionValue_Case439_R62091(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        ' Sets rule 62089's IDs on oRule before its answer lookup; the third value is 0, like the
        ' other group rules, while the case-level rules use 439.
        oRule.SetMainProperties(62089, 0, 0, 0, 0, 0)

        '*Action Condition*
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", _
            RuleVariableTypes.Answer, _
            winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, _
            RuleSections.Definition, _
            "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"
        ' Runs only for the PVC Direct Set sidelite option. It is the last sub-rule, so its result
        ' is what the caller receives.
        If boolResult Then rc = GetWindowInstructionValue_Case439_R62089(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        Return rc
    End Function
#End Region

End Class
