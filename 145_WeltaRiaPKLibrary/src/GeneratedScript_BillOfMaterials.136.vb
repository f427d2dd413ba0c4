' Computes bill-of-materials instruction values for a window, one function per case number, each
' returning a string. Each function starts from a base value or an empty string and then applies
' its rules in a fixed order. A matching rule either overwrites the result with a literal or adds
' or subtracts a literal from it, and logs a history entry under that rule number. The functions
' for cases 714, 930, 691 and 445 build their own BOMRule, bound to the window, its parent
' wrapping and its grille app, plus a case-specific WindowInfo object. The Case728 function
' instead receives the rule, the window info and the lookup attributes from its caller, so any
' condition results it caches on winProps stay visible to whoever holds that object.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Starts from the Unit assembly's Panel4Width value and then applies seven adjustments in
    ''' order: minus .0625 unless A11I522Cdr, minus .6875, plus .125 three times under separate
    ''' conditions, an unconditional minus .0625, and minus .625. For example, if Panel4Width is
    ''' "30" and only the two .0625 steps apply, rc goes 30 → 29.9375 → 29.875. The incoming rc
    ''' argument is replaced at the first step, so its passed value does not reach the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case728_R64760(
                                 ByVal AssemblyID As Integer, _
                                 ByVal InstructionID As Integer, _
                                 ByVal rc As String, _
                                 ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                 ByVal winProps As WindowInfo_WNAIV728, _
                                 ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' newAnswer holds each step's literal text, while ourInput and newAddition receive the
        ' numeric forms FormatAsSingle produces for rc and that literal.
        Dim newAnswer As String = String.Empty
        Dim ourInput As Single = 0.0F
        Dim newAddition As Single = 0.0F
        ' Starting at True makes the first block run on every call, so the base value is always
        ' fetched and logged.
        Dim ruleTrue As Boolean = True

        If ruleTrue Then
            ' Reads Panel4Width from the Unit assembly through the caller's attributes, so the
            ' base comes from another assembly's instruction rather than this window's own
            ' answers.
            newAnswer = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel4Width")
            rc = newAnswer
            AddHistoryLogEntryVirtualFunctionRule(64751, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "Get Other Assembly Instruction Value", "Unit", "Panel4Width")
        End If


        ' Lazy cache: CustomCondition runs at most once per condition name for a given winProps,
        ' after which the NotSet flag is cleared and the stored result is reused by later steps
        ' and by any other code sharing winProps.
        If winProps.CFNotSet_A11I522Cdr Then
            winProps.CF_A11I522Cdr = CustomCondition("A11I522Cdr", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cdr = False
        End If

        ' Shared arithmetic pattern: when both rc and the literal pass FormatAsSingle, the literal
        ' is subtracted. If only the literal fails, rc becomes the literal. If rc fails but is
        ' non-empty, it is left unchanged. If rc is empty, it becomes an error message naming the
        ' rule.
        If Not winProps.CF_A11I522Cdr Then
            newAnswer = ".0625"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput -= newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                ' m_sError is formatted with the rule number and the verb. Because the message is
                ' not empty, a later step leaves it unchanged whenever FormatAsSingle cannot read
                ' it.
                rc = String.Format(m_sError, "64752", "subtract from")
            End If
            ' The history entry is written whether rc was adjusted, replaced or turned into an
            ' error, so the log records that the rule fired rather than that the arithmetic
            ' succeeded.
            AddHistoryLogEntryStandardValueRule(64752, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SUBTRACT_FROM_BOM_VALUE, BomHistoryTargets.VALUE, ".0625")
        End If
        If winProps.CFNotSet_A11I482Cas Then
            winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I482Cas = False
        End If

        ' The rule needs A11I482Cas false and ICAP483 true; ICAP483 is evaluated only when the
        ' first test passes, so its cache may stay unset.
        ruleTrue = Not winProps.CF_A11I482Cas
        If ruleTrue Then
            If winProps.CFNotSet_ICAP483 Then
                winProps.CF_ICAP483 = CustomCondition("ICAP483", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP483 = False
            End If
            ruleTrue = winProps.CF_ICAP483
        End If

        If ruleTrue Then
            newAnswer = ".6875"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput -= newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64753", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64753, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SUBTRACT_FROM_BOM_VALUE, BomHistoryTargets.VALUE, ".6875")
        End If

        ' Sets rule number 64754 on the caller's rule before the swing-orientation lookups, so
        ' CSRuleVariableValue evaluates them under this rule's identity.
        oRule.SetMainProperties(64754, 0, 728, 0, 0, 0)

        ' First alternative: Inswing with A11I522Csl and hinged on the right; all three must hold.
        ruleTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDown, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Inswing"
        If ruleTrue Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            ruleTrue = winProps.CF_A11I522Csl
        End If
        If ruleTrue Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            ruleTrue = winProps.CF_IsHingedOnRightSL
        End If
        ' Second alternative, tried only when the first fails: Outswing with A11I522Csl and hinged
        ' on the left. A11I522Csl is already cached if the first branch reached it.
        If Not ruleTrue Then
            ruleTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDown, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Outswing"
            If ruleTrue Then
                If winProps.CFNotSet_A11I522Csl Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = False
                End If
                ruleTrue = winProps.CF_A11I522Csl
            End If
            If ruleTrue Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                ruleTrue = winProps.CF_IsHingedOnLeftSL
            End If
        End If

        ' Adds .125 when either swing/hinge alternative matched; e.g. 29.875 becomes 30.
        If ruleTrue Then
            newAnswer = ".125"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput += newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64754", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64754, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM_VALUE, BomHistoryTargets.VALUE, ".125")
        End If

        If winProps.CFNotSet_A11I522Csa Then
            winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = False
        End If

        ' Combined test is (A11I522Csa and not A11I521Csl) or (not A11I521Csl and A11I522Cac),
        ' which reduces to: A11I521Csl false and at least one of Csa or Cac true.
        ruleTrue = winProps.CF_A11I522Csa
        If ruleTrue Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            ruleTrue = Not winProps.CF_A11I521Csl
        End If
        ' Second alternative: A11I521Csl is re-checked through the cache, and A11I522Cac is
        ' evaluated only if Csl is false.
        If Not ruleTrue Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            ruleTrue = Not winProps.CF_A11I521Csl
            If ruleTrue Then
                If winProps.CFNotSet_A11I522Cac Then
                    winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cac = False
                End If
                ruleTrue = winProps.CF_A11I522Cac
            End If
        End If

        ' Adds .125 for rule 64755. With Cac true and Csl false, this and the next step both fire,
        ' giving +.25 in total.
        If ruleTrue Then
            newAnswer = ".125"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput += newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64755", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64755, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM_VALUE, BomHistoryTargets.VALUE, ".125")
        End If

        ' Ensures A11I522Cac is evaluated even when the previous combined test short-circuited
        ' before reaching it.
        If winProps.CFNotSet_A11I522Cac Then
            winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cac = False
        End If

        If winProps.CF_A11I522Cac Then
            newAnswer = ".125"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput += newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64756", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64756, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM_VALUE, BomHistoryTargets.VALUE, ".125")
        End If

        ' Unconditional subtraction of .0625 under rule 64757, applied on every call after the
        ' conditional additions.
        If True Then
            newAnswer = ".0625"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput -= newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64757", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64757, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SUBTRACT_FROM_BOM_VALUE, BomHistoryTargets.VALUE, ".0625")
        End If

        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If

        ' Subtracts .625 when A11I517C4 holds. This is the last adjustment, so it applies to
        ' whatever value the earlier steps produced.
        If winProps.CF_A11I517C4 Then
            newAnswer = ".625"
            If FormatAsSingle(rc, ourInput) Then
                If FormatAsSingle(newAnswer, newAddition) Then
                    ourInput -= newAddition
                    rc = SingleToString(ourInput)
                Else
                    rc = newAnswer
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64758", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64758, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SUBTRACT_FROM_BOM_VALUE, BomHistoryTargets.VALUE, ".625")
        End If

        ' The result may be a numeric string, non-numeric text carried through from the base
        ' value, or an error message from the first step that found rc empty.
        Return rc

    End Function

    ''' <summary>
    ''' Maps the frame options color answer to a color code, for example "Cream White (#137)" to
    ''' "W137" and "Fir Texture" to "FIR". The five tests compare one answer against distinct
    ''' literals, so at most one rule matches; if none does, the empty initial ourRC is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case714(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWrapping As WeltaRia.MIREVELWrapping
        Dim pWindow As WeltaRia.AWindow
        Dim pGrilleApp As WeltaRia.AGrilleApp

        Dim answer As String

        Dim ourRule As NonCS_BillOfMaterials.BOMRule
        Dim ourRC As String = String.Empty

        pWindow = SourceWindow
        pWrapping = Nothing
        pGrilleApp = Nothing

        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        ' The BOMRule carries the window, wrapping and grille app that CSRuleVariableValue
        ' evaluates against; each rule number is set on it just before its test.
        ourRule = New NonCS_BillOfMaterials.BOMRule()
        ourRule.Window = pWindow
        ourRule.Wrapping = pWrapping
        ourRule.GrilleApp = pGrilleApp

        answer = String.Empty
        Dim theRule As Boolean
        Dim winProps As New WindowInfo_WNAIV714(pWindow)

        ' SetMainProperties is called before each test so that rule evaluation runs under the
        ' matching rule number.
        ourRule.SetMainProperties(62111, 0, 714, 0, 0, 0)
        theRule = CSRuleVariableValue(ourRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.DropDown, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "White (#141)"
        If theRule Then
            answer = "W141"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(62111, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "W141")
        End If
        ourRule.SetMainProperties(62112, 0, 714, 0, 0, 0)
        theRule = CSRuleVariableValue(ourRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.DropDown, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cream White (#137)"
        If theRule Then
            answer = "W137"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(62112, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "W137")
        End If
        ourRule.SetMainProperties(76898, 0, 714, 0, 0, 0)
        theRule = CSRuleVariableValue(ourRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.DropDown, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Oak Adler Texture"
        If theRule Then
            answer = "OAK"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(76898, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "OAK")
        End If
        ourRule.SetMainProperties(76899, 0, 714, 0, 0, 0)
        theRule = CSRuleVariableValue(ourRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.DropDown, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cherry Mahogany Texture"
        If theRule Then
            answer = "CHERRY"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(76899, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "CHERRY")
        End If
        ourRule.SetMainProperties(76900, 0, 714, 0, 0, 0)
        theRule = CSRuleVariableValue(ourRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.DropDown, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Fir Texture"
        If theRule Then
            answer = "FIR"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(76900, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "FIR")
        End If
        Return ourRC
    End Function

    ''' <summary>
    ''' Returns the window's Base Jamb Depth, replaced by "5.5" for assemblies 129 or 217 with a 6
    ''' 5/8" jamb width and either an All PVC or Aluminum sill.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case930(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWrapping As WeltaRia.MIREVELWrapping
        Dim pWindow As WeltaRia.AWindow
        Dim pGrilleApp As WeltaRia.AGrilleApp

        Dim answer As String

        Dim ourRule As NonCS_BillOfMaterials.BOMRule
        Dim ourRC As String = String.Empty

        pWindow = SourceWindow
        pWrapping = Nothing
        pGrilleApp = Nothing

        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        ourRule = New NonCS_BillOfMaterials.BOMRule()
        ourRule.Window = pWindow
        ourRule.Wrapping = pWrapping
        ourRule.GrilleApp = pGrilleApp

        answer = String.Empty
        Dim theRule As Boolean
        Dim winProps As New WindowInfo_WNAIV930(pWindow)

        ' The attributes object pairs the window with this assembly so the question lookup reads
        ' the answer in that context.
        Dim ourInstruction As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Always runs, so the jamb depth is the default result and is logged under rule 72298.
        If True Then
            answer = GetWindowQuestionCurrentFloatValue(ourInstruction, "Frame", "Base Jamb Depth")
            ourRC = answer
            AddHistoryLogEntryVirtualFunctionRule(72298, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")
        End If

        ourRule.SetMainProperties(89316, 0, 930, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this is four complete alternatives. For example,
        ' AssemblyID 217 with jamb "6 5/8""" and "Aluminum Sill" yields "5.5", while AssemblyID
        ' 130 keeps the jamb depth. The doubled quote is VB's escape for the inch mark.
        theRule = AssemblyID = 129 AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "6 5/8""" AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.DropDown, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill" OrElse  _
            AssemblyID = 217 AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "6 5/8""" AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.DropDown, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill" OrElse  _
            AssemblyID = 129 AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "6 5/8""" AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.DropDown, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Aluminum Sill" OrElse  _
            AssemblyID = 217 AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "6 5/8""" AndAlso CSRuleVariableValue(ourRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.DropDown, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Aluminum Sill"
        If theRule Then
            answer = "5.5"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(89316, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "5.5")
        End If
        Return ourRC
    End Function

    ''' <summary>
    ''' Returns the window's Panel Width, replaced for cut-slab sidelites whose call width is
    ''' negative by "33.75" when panel width exceeds 13.875, or by "13.875" otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case691(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWrapping As WeltaRia.MIREVELWrapping
        Dim pWindow As WeltaRia.AWindow
        Dim pGrilleApp As WeltaRia.AGrilleApp

        Dim answer As String

        Dim ourRule As NonCS_BillOfMaterials.BOMRule
        Dim ourRC As String = String.Empty

        pWindow = SourceWindow
        pWrapping = Nothing
        pGrilleApp = Nothing

        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        ourRule = New NonCS_BillOfMaterials.BOMRule()
        ourRule.Window = pWindow
        ourRule.Wrapping = pWrapping
        ourRule.GrilleApp = pGrilleApp

        answer = String.Empty
        Dim theRule As Boolean
        Dim winProps As New WindowInfo_WNAIV691(pWindow)

        Dim ourInstruction As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Always runs, so the panel width value is the default whenever neither sidelite rule
        ' matches.
        If True Then
            answer = GetWindowDimensionValue(ourInstruction, "Panel Width")
            ourRC = answer
            AddHistoryLogEntryVirtualFunctionRule(60286, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "Get Dimension Value (Window)", "Panel Width")
        End If

        ourRule.SetMainProperties(60287, 0, 691, 0, 0, 0)
        ' The numeric checks come first, so the dropdown answer is read only for sidelites with a
        ' negative call width. A panel width of exactly 13.875 fails this > test and falls to the
        ' next rule.
        theRule = winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso  _
            winProps.DV1_CallWidthValue < 0.0F AndAlso  _
            winProps.DV2_PanelWidthValue > 13.875F AndAlso  _
            CSRuleVariableValue(ourRule, New RuleVariable("QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.DropDown, winProps.QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab"
        If theRule Then
            answer = "33.75"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(60287, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "33.75")
        End If
        ourRule.SetMainProperties(60288, 0, 691, 0, 0, 0)
        ' The <= split makes this rule and the previous one mutually exclusive; e.g. a panel width
        ' of 12 gives "13.875" and 14 gives "33.75".
        theRule = winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso  _
            winProps.DV1_CallWidthValue < 0.0F AndAlso  _
            winProps.DV2_PanelWidthValue <= 13.875F AndAlso  _
            CSRuleVariableValue(ourRule, New RuleVariable("QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.DropDown, winProps.QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab"
        If theRule Then
            answer = "13.875"
            ourRC = answer
            AddHistoryLogEntryStandardValueRule(60288, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "13.875")
        End If
        Return ourRC
    End Function

    ''' <summary>
    ''' Looks up attribute 246 keyed by the window's base product type and returns whatever the
    ''' lookup yields.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case445(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWrapping As WeltaRia.MIREVELWrapping
        Dim pWindow As WeltaRia.AWindow
        Dim pGrilleApp As WeltaRia.AGrilleApp

        Dim answer As String
        Dim partNumber As String

        Dim ourRule As NonCS_BillOfMaterials.BOMRule
        Dim ourRC As String = String.Empty

        pWindow = SourceWindow
        pWrapping = Nothing
        pGrilleApp = Nothing

        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        ourRule = New NonCS_BillOfMaterials.BOMRule()
        ourRule.Window = pWindow
        ourRule.Wrapping = pWrapping
        ourRule.GrilleApp = pGrilleApp

        answer = String.Empty
        partNumber = ""
        Dim theRule As Boolean
        Dim winProps As New WindowInfo_WNAIV445(pWindow)

        ourRule.SetMainProperties(26825, 0, 445, 0, 0, 0)
        theRule = True
        If theRule Then
            ' Records lookup table 213 and attribute 246 on the rule before the lookup is made.
            ourRule.SetLookupProperties(213, 246, "ID Base Product Type")
            ' The enum is converted to its integer and then to text, so the key is the numeric
            ' code as a string; e.g. a value of 3 becomes "3".
            partNumber = CStr(CInt(winProps.iBasePType))
            ' Both extra key arguments are empty, so only the product-type code and attribute
            ' "246" select the row.
            answer = DataAccess.LookupAttribute(partNumber, String.Empty, String.Empty, "246")
            ourRC = answer
            AddHistoryLogEntryLookupTableRule(26825, ourRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.INCLUDE_VALUE, BomHistoryTargets.VALUE, "ID Base Product Type")
        End If
        Return ourRC
    End Function


End Class
