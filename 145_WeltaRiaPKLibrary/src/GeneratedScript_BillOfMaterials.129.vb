' Computes two window bill-of-materials instruction values as strings. Each starts from a
' looked-up dimension and then applies a fixed sequence of add, subtract and divide steps, most of
' them conditional. Each case function builds one BOMLookupRoutineAttributes from the window and
' assembly, and every custom condition and other-assembly lookup goes through it. Condition
' results are cached on a per-call WindowInfo object through paired CF_ and CFNotSet_ members, so
' a condition used in several steps reaches CustomCondition at most once. Every step that fires
' writes a history log entry with its rule id and the running value, and the final string is
' returned.
Imports WeltaRia

'================================================================================
' Generated BOM Lookup and Rule Functions
'================================================================================
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Lookup Routines"

#Region "(Section) Window Instruction Values - Expanded Cases"

    ''' <summary>
    ''' Picks a starting value from one of two Unit panel widths and always adds .8125. It then
    ''' conditionally adds 0.125, adds or subtracts .375, and applies up to two .125 subtractions
    ''' that depend on swing orientation and hinge side. Worked example: Panel3Width 24, with
    ''' A11I517C3, A11I521Cac, A11I521Csa and A11I482Cas true and no swing step firing, gives 24 +
    ''' .8125 + 0.125 + .375 = 25.3125.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case211(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' --------------------------------------------------------------------------------
        ' Declare Variables
        Dim sOut As String = String.Empty

        ' The window's wrapping and grille app are read here and attached to r211 together with
        ' the window itself.
        Dim OperatingWindow As WeltaRia.AWindow = SourceWindow
        Dim OperatingWrappingObject As WeltaRia.MIREVELWrapping = Nothing
        Dim OperatingGrilleAppObject As WeltaRia.AGrilleApp = Nothing

        OperatingWrappingObject = OperatingWindow.ParentWrapping
        OperatingGrilleAppObject = OperatingWindow.Grilleapp

        ' --------------------------------------------------------------------------------
        ' Declare and Set BOM Rule
        Dim r211 As New BOMRule
        ' r211 is only handed to CSRuleVariableValue in the swing-orientation steps, and
        ' SetMainProperties is called on it just before each of those steps.
        r211.Window = OperatingWindow
        r211.Wrapping = OperatingWrappingObject
        r211.GrilleApp = OperatingGrilleAppObject

        ' sTemp holds each step's operand, fOut and fTemp receive parsed numbers, and bTest
        ' carries the running truth of each compound test. All four are reused from step to step,
        ' and fOut and fTemp are only read after FormatAsSingle has reported success on them.
        Dim sTemp As String = String.Empty
        Dim fOut As Single = 0
        Dim fTemp As Single = 0
        Dim bTest As Boolean

        ' --------------------------------------------------------------------------------
        ' Window Info (from window data table)
        Dim winf As New WindowInfo_WNAIV211(OperatingWindow)
        ' --------------------------------------------------------------------------------
        ' (Section): BOM Lookup Routine Attributes

        ' --------------------------------------------------------------------------------
        ' Set BOMLookupAttributes

        Dim BOMLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' --------------------------------------------------------------------------------
        ' Set Instruction Value
        If winf.CFNotSet_A11I517C4 Then
            ' This is a lazy cache. CFNotSet_A11I517C4 guards the call, and clearing it after
            ' storing the result means later checks of A11I517C4 reuse CF_A11I517C4 instead of
            ' calling CustomCondition again. Every condition below follows the same guard, store,
            ' clear-flag pattern, so adding a condition needs both members on the WindowInfo type
            ' and these same three lines.
            winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C4 = False
        End If
        bTest = winf.CF_A11I517C4
        If bTest Then
            ' When A11I517C4 holds, the starting value is the Unit assembly's Panel4Width, and it
            ' replaces sOut outright instead of combining with it.
            sTemp = GetOtherAssemblyInstructionValue(BOMLookupAttributes, "Unit", "Panel4Width")
            sOut = sTemp
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryVirtualFunctionRule(42700, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.QueryOtherAssemblyInstruction, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel4Width"})
        End If 'InstructionTest()

        ' This runs after the Panel4Width check, so when both A11I517C4 and A11I517C3 hold,
        ' Panel3Width overwrites the earlier value while both log entries remain. When neither
        ' holds, sOut stays empty going into the .8125 step.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            sTemp = GetOtherAssemblyInstructionValue(BOMLookupAttributes, "Unit", "Panel3Width")
            sOut = sTemp
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryVirtualFunctionRule(42702, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.QueryOtherAssemblyInstruction, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel3Width"})
        End If 'InstructionTest()

        ' This step is unconditional, and every arithmetic step follows its pattern. If sOut and
        ' the operand both parse as Single, the result is computed and turned back into a string
        ' by SingleToString. If only the operand fails to parse, it replaces sOut. If sOut fails
        ' to parse and is empty, an error text naming the rule is stored. If sOut fails to parse
        ' and is non-empty, it is left unchanged. Example: a Panel4Width of 30 becomes 30.8125.
        If True Then
            sTemp = ".8125"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                ' The error text is non-empty, so if FormatAsSingle rejects it, every later step
                ' leaves it untouched and the first failing rule id reaches the caller. The
                ' history entry below is written either way, with whatever sOut now holds.
                sOut = String.Format(m_sError, "57433", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(57433, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, ".8125")
        End If 'InstructionTest()

        ' Evaluates (A11I517C3 And A11I521Cac) Or (A11I517C4 And A11I522Cac) with
        ' short-circuiting. Each inner condition is computed only when its outer one holds, and
        ' the A11I517C4 branch is tried only when the first branch came out false.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            If winf.CFNotSet_A11I521Cac Then
                winf.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Cac = False
            End If
            bTest = winf.CF_A11I521Cac
        End If
        ' A false bTest here means the first branch failed, so the second branch's result
        ' overwrites it. A true first branch skips this block and keeps bTest true.
        If Not bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
            If bTest Then
                If winf.CFNotSet_A11I522Cac Then
                    winf.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I522Cac = False
                End If
                bTest = winf.CF_A11I522Cac
            End If
        End If
        ' Adds 0.125 when either branch held; for example 24.8125 becomes 24.9375.
        If bTest Then
            sTemp = "0.125"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60357", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60357, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "0.125")
        End If 'InstructionTest()

        ' Evaluates (A11I517C3 And A11I521Csa And A11I482Cas) Or (A11I517C4 And A11I521Csa And
        ' A11I482Cas). Both branches read the same cached A11I521Csa and A11I482Cas, so this
        ' amounts to (A11I517C3 Or A11I517C4) And A11I521Csa And A11I482Cas.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            If winf.CFNotSet_A11I521Csa Then
                winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Csa = False
            End If
            bTest = winf.CF_A11I521Csa
        End If
        If bTest Then
            If winf.CFNotSet_A11I482Cas Then
                winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I482Cas = False
            End If
            bTest = winf.CF_A11I482Cas
        End If
        If Not bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
            If bTest Then
                If winf.CFNotSet_A11I521Csa Then
                    winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I521Csa = False
                End If
                bTest = winf.CF_A11I521Csa
            End If
            If bTest Then
                If winf.CFNotSet_A11I482Cas Then
                    winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I482Cas = False
                End If
                bTest = winf.CF_A11I482Cas
            End If
        End If
        ' Adds .375 when the test held; for example 24.9375 becomes 25.3125.
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "57432", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(57432, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' Same shape as the previous test, but with A11I521Csa negated: it needs A11I517C3 or
        ' A11I517C4, A11I482Cas true and A11I521Csa false. Both tests read the same cached
        ' A11I521Csa, so at most one of the .375 add and the .375 subtract can fire.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            If winf.CFNotSet_A11I521Csa Then
                winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Csa = False
            End If
            ' Negating the cached value here is what separates this step from the .375 add above;
            ' removing the Not would make both steps fire together and cancel out.
            bTest = Not winf.CF_A11I521Csa
        End If
        If bTest Then
            If winf.CFNotSet_A11I482Cas Then
                winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I482Cas = False
            End If
            bTest = winf.CF_A11I482Cas
        End If
        If Not bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
            If bTest Then
                If winf.CFNotSet_A11I521Csa Then
                    winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I521Csa = False
                End If
                bTest = Not winf.CF_A11I521Csa
            End If
            If bTest Then
                If winf.CFNotSet_A11I482Cas Then
                    winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I482Cas = False
                End If
                bTest = winf.CF_A11I482Cas
            End If
        End If
        ' Subtracts .375 when the test held; for example 24.9375 becomes 24.5625.
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60356", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60356, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' --------------------------------------------------------------------------------
        ' Set BOM Rule properties
        r211.SetMainProperties(57442, 0, 211, 0, 0, 0)

        ' r211 reaches CSRuleVariableValue after SetMainProperties(57442, ...), the same number
        ' this step logs, and the answer is compared with the literal "Inswing". The full test is
        ' (Inswing And A11I517C3 And A11I521Csl And Not IsHingedOnRightSL) Or (Outswing And
        ' A11I517C3 And A11I521Csl And Not IsHingedOnLeftSL).
        bTest = CSRuleVariableValue(r211, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winf.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing"
        If bTest Then
            If winf.CFNotSet_A11I517C3 Then
                winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C3 = False
            End If
            bTest = winf.CF_A11I517C3
        End If
        If bTest Then
            If winf.CFNotSet_A11I521Csl Then
                winf.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Csl = False
            End If
            bTest = winf.CF_A11I521Csl
        End If
        If bTest Then
            If winf.CFNotSet_IsHingedOnRightSL Then
                winf.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_IsHingedOnRightSL = False
            End If
            ' Negated, so the Inswing branch passes only when IsHingedOnRightSL is false.
            bTest = Not winf.CF_IsHingedOnRightSL
        End If
        If Not bTest Then
            ' Reached only when the Inswing branch failed, and the rule variable is looked up
            ' again, this time compared with "Outswing". An answer matching neither string makes
            ' the whole test false, and no .125 is subtracted.
            bTest = CSRuleVariableValue(r211, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winf.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing"
            If bTest Then
                If winf.CFNotSet_A11I517C3 Then
                    winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I517C3 = False
                End If
                bTest = winf.CF_A11I517C3
            End If
            If bTest Then
                If winf.CFNotSet_A11I521Csl Then
                    winf.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I521Csl = False
                End If
                bTest = winf.CF_A11I521Csl
            End If
            If bTest Then
                If winf.CFNotSet_IsHingedOnLeftSL Then
                    winf.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_IsHingedOnLeftSL = False
                End If
                ' The Outswing branch mirrors the Inswing one but checks the opposite hinge side,
                ' IsHingedOnLeftSL, again negated.
                bTest = Not winf.CF_IsHingedOnLeftSL
            End If
        End If
        ' Subtracts .125 under rule 57442; for example 25.3125 becomes 25.1875.
        If bTest Then
            sTemp = ".125"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "57442", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(57442, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, ".125")
        End If 'InstructionTest()

        ' --------------------------------------------------------------------------------
        ' Set BOM Rule properties
        r211.SetMainProperties(57443, 0, 211, 0, 0, 0)

        ' Same test as the previous step, run after r211 is re-set to 57443, with A11I517C4 and
        ' A11I522Csl replacing A11I517C3 and A11I521Csl. Hinge results already computed by the
        ' previous step come from the cache. Both .125 subtractions can fire together only when
        ' A11I517C4 and A11I517C3 both hold.
        bTest = CSRuleVariableValue(r211, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winf.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing"
        If bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
        End If
        If bTest Then
            If winf.CFNotSet_A11I522Csl Then
                winf.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I522Csl = False
            End If
            bTest = winf.CF_A11I522Csl
        End If
        If bTest Then
            If winf.CFNotSet_IsHingedOnRightSL Then
                winf.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_IsHingedOnRightSL = False
            End If
            bTest = Not winf.CF_IsHingedOnRightSL
        End If
        If Not bTest Then
            bTest = CSRuleVariableValue(r211, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winf.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing"
            If bTest Then
                If winf.CFNotSet_A11I517C4 Then
                    winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I517C4 = False
                End If
                bTest = winf.CF_A11I517C4
            End If
            If bTest Then
                If winf.CFNotSet_A11I522Csl Then
                    winf.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I522Csl = False
                End If
                bTest = winf.CF_A11I522Csl
            End If
            If bTest Then
                If winf.CFNotSet_IsHingedOnLeftSL Then
                    winf.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_IsHingedOnLeftSL = False
                End If
                bTest = Not winf.CF_IsHingedOnLeftSL
            End If
        End If
        ' Subtracts .125 under rule 57443. Whatever string sOut holds after this step, numeric or
        ' error text, is what the function returns.
        If bTest Then
            sTemp = ".125"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "57443", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(57443, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, ".125")
        End If 'InstructionTest()
        ' --------------------------------------------------------------------------------
        ' Return a Value
        Return sOut

    End Function 'GetWindowInstructionValue_Case211()

    ''' <summary>
    ''' Starts from the current assembly's Frame Width, subtracts two drill positions, applies
    ''' paired .375 corrections, halves the result and then may add .375. Example: Frame Width 36
    ''' with drill positions 4 and 4 gives 28. With A11I519Csa and A11I481Cas true it drops to
    ''' 27.625, halving gives 13.8125, and A11I483Cas true brings it to 14.1875. Corrections made
    ''' before the divide are halved; the last one is not.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case210(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' --------------------------------------------------------------------------------
        ' Declare Variables
        Dim sOut As String = String.Empty

        Dim OperatingWindow As WeltaRia.AWindow = SourceWindow
        Dim OperatingWrappingObject As WeltaRia.MIREVELWrapping = Nothing
        Dim OperatingGrilleAppObject As WeltaRia.AGrilleApp = Nothing

        OperatingWrappingObject = OperatingWindow.ParentWrapping
        OperatingGrilleAppObject = OperatingWindow.Grilleapp

        ' --------------------------------------------------------------------------------
        ' Declare and Set BOM Rule
        Dim r210 As New BOMRule
        r210.Window = OperatingWindow
        r210.Wrapping = OperatingWrappingObject
        r210.GrilleApp = OperatingGrilleAppObject

        ' These are the same scratch variables as in case 211, reused across steps in the same
        ' way.
        Dim sTemp As String = String.Empty
        Dim fOut As Single = 0
        Dim fTemp As Single = 0
        Dim bTest As Boolean

        ' --------------------------------------------------------------------------------
        ' Window Info (from window data table)
        Dim winf As New WindowInfo_WNAIV210(OperatingWindow)
        ' --------------------------------------------------------------------------------
        ' (Section): BOM Lookup Routine Attributes

        ' --------------------------------------------------------------------------------
        ' Set BOMLookupAttributes

        Dim BOMLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' --------------------------------------------------------------------------------
        ' Set Instruction Value
        If True Then
            ' The If True block always runs its three steps in order, and this Frame Width lookup
            ' replaces sOut outright.
            sTemp = GetOtherAssemblyInstructionValue(BOMLookupAttributes, "Current Assembly", "Frame Width")
            sOut = sTemp
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryVirtualFunctionRule(42693, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.QueryOtherAssemblyInstruction, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            ' Each drill position is subtracted as its own logged step, 57439 and then 57440. If a
            ' drill position does not parse, its raw text replaces sOut. When FormatAsSingle then
            ' rejects that text, every later step leaves it as it is and it is returned unchanged.
            sTemp = GetOtherAssemblyInstructionValue(BOMLookupAttributes, "Current Assembly", "Astragal/Mullion Drill Position #1")
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                ' An empty Frame Width lands here and stores the 57439 error text. The second
                ' drill-position step then sees a non-empty sOut and does not overwrite it with
                ' its own error.
                sOut = String.Format(m_sError, "57439", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryVirtualFunctionRule(57439, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Astragal/Mullion Drill Position #1"})
            sTemp = GetOtherAssemblyInstructionValue(BOMLookupAttributes, "Current Assembly", "Astragal/Mullion Drill Position #2")
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "57440", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryVirtualFunctionRule(57440, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Astragal/Mullion Drill Position #2"})
        End If 'InstructionTest()

        ' With A11I481Cas true, this step subtracts .375 when A11I519Csa holds, and the next step
        ' adds .375 when it does not. So exactly one of the pair fires when A11I481Cas holds, and
        ' neither fires when it fails.
        If winf.CFNotSet_A11I519Csa Then
            winf.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I519Csa = False
        End If
        bTest = winf.CF_A11I519Csa
        If bTest Then
            If winf.CFNotSet_A11I481Cas Then
                winf.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I481Cas = False
            End If
            bTest = winf.CF_A11I481Cas
        End If
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60358", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60358, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        If winf.CFNotSet_A11I519Csa Then
            winf.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I519Csa = False
        End If
        ' The negated cached A11I519Csa is what makes this step the exclusive counterpart of the
        ' .375 subtraction above.
        bTest = Not winf.CF_A11I519Csa
        If bTest Then
            If winf.CFNotSet_A11I481Cas Then
                winf.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I481Cas = False
            End If
            bTest = winf.CF_A11I481Cas
        End If
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60359", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60359, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' This is the same compound test as case 211's .375 add, (A11I517C3 Or A11I517C4) And
        ' A11I521Csa And A11I482Cas, but here it subtracts. The mirror step with A11I521Csa
        ' negated adds, so the signs are the reverse of case 211's.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            If winf.CFNotSet_A11I521Csa Then
                winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Csa = False
            End If
            bTest = winf.CF_A11I521Csa
        End If
        If bTest Then
            If winf.CFNotSet_A11I482Cas Then
                winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I482Cas = False
            End If
            bTest = winf.CF_A11I482Cas
        End If
        If Not bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
            If bTest Then
                If winf.CFNotSet_A11I521Csa Then
                    winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I521Csa = False
                End If
                bTest = winf.CF_A11I521Csa
            End If
            If bTest Then
                If winf.CFNotSet_A11I482Cas Then
                    winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I482Cas = False
                End If
                bTest = winf.CF_A11I482Cas
            End If
        End If
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut - fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60360", "subtract from")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60360, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' Needs A11I521Csa false where the previous step needed it true, so at most one of this
        ' .375 add and the preceding .375 subtraction fires.
        If winf.CFNotSet_A11I517C3 Then
            winf.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I517C3 = False
        End If
        bTest = winf.CF_A11I517C3
        If bTest Then
            If winf.CFNotSet_A11I521Csa Then
                winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I521Csa = False
            End If
            bTest = Not winf.CF_A11I521Csa
        End If
        If bTest Then
            If winf.CFNotSet_A11I482Cas Then
                winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I482Cas = False
            End If
            bTest = winf.CF_A11I482Cas
        End If
        If Not bTest Then
            If winf.CFNotSet_A11I517C4 Then
                winf.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(BOMLookupAttributes))
                winf.CFNotSet_A11I517C4 = False
            End If
            bTest = winf.CF_A11I517C4
            If bTest Then
                If winf.CFNotSet_A11I521Csa Then
                    winf.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I521Csa = False
                End If
                bTest = Not winf.CF_A11I521Csa
            End If
            If bTest Then
                If winf.CFNotSet_A11I482Cas Then
                    winf.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
                    winf.CFNotSet_A11I482Cas = False
                End If
                bTest = winf.CF_A11I482Cas
            End If
        End If
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60361", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60361, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' Halves the running value unconditionally. Every adjustment made above is halved along
        ' with the base, so 27.625 becomes 13.8125. A non-numeric sOut passes through, and an
        ' empty one gets the 42694 error text.
        If True Then
            sTemp = "2"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut / fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "42694", "divide by")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(42694, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.InstructionValue, "2")
        End If 'InstructionTest()

        ' A11I483Cas is checked after the halving, so its .375 is added in full: 13.8125 becomes
        ' 14.1875. Moving this step above the divide would add only half as much.
        If winf.CFNotSet_A11I483Cas Then
            winf.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(BOMLookupAttributes))
            winf.CFNotSet_A11I483Cas = False
        End If
        bTest = winf.CF_A11I483Cas
        If bTest Then
            sTemp = ".375"
            If Me.FormatAsSingle(sOut, fOut) Then
                If Me.FormatAsSingle(sTemp, fTemp) Then
                    fOut = fOut + fTemp
                    sOut = Me.SingleToString(fOut)
                Else
                    sOut = sTemp
                End If
            ElseIf sOut.Length = 0 Then
                sOut = String.Format(m_sError, "60352", "add to")
            End If
            ' --------------------------------------------------------------------------------
            ' Historical log entry
            AddHistoryLogEntryStandardValueRule(60352, sOut, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, ".375")
        End If 'InstructionTest()

        ' --------------------------------------------------------------------------------
        ' Return a Value
        Return sOut

    End Function 'GetWindowInstructionValue_Case210()

#End Region 'Section/WindowInstructionValue

#End Region 'Lookup Functions

End Class 'GeneratedScript_BillOfMaterials
