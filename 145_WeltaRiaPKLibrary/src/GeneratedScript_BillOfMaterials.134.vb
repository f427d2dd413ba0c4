' Works out one instruction's value as text. It starts from the "Panel3Width" value that
' GetOtherAssemblyInstructionValue returns for "Unit", then applies a fixed sequence of
' conditional rules, each adding or subtracting a constant or handing the running value to a
' helper function. Each rule's condition combines custom condition results with the swing
' orientation question answer. Custom condition results are cached on the winProps object through
' a CF_ value and a CFNotSet_ flag pair, so a condition is evaluated at most once per winProps
' here and later rules reuse the cached result. Each arithmetic rule records a history entry under
' its rule number, so the order of rules also fixes the order of the log.
Imports WeltaRia.PKLibrary.NonCS_BomFunctions
Imports WeltaRia.PKLibrary.PKPackages
Imports WeltaRia.Interface
Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Structures - External Data Sources"


#End Region

#Region "Structures - Windows"

#Region "Window Info Classes"

#End Region

#End Region

#Region "Collections"


#End Region

#Region "Built In History Logs"

#End Region

#Region "External Data Tables"


#End Region

#Region "Window Combination Conditions"


#End Region

#Region "Condition Results"

#End Region

#Region "Shared Variables"


#End Region

#Region "Shared Object Variables"


#End Region

#Region "Rule Functions"

#End Region

#Region "Query Functions"

#End Region

#Region "Custom Conditions"


#End Region

#Region "OnOrderClose Code"


#End Region

#Region "Retrieve Window Instruction Value Functions"

    ''' <summary>
    ''' Returns the adjusted value. The incoming rc is overwritten by the first rule, because that
    ''' rule always runs. The result is a numeric string when every step could parse its input.
    ''' Otherwise it is an error message, or whatever non-numeric text was present when parsing
    ''' first failed.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case727_R64722(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV727, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sCurValue As String = String.Empty
        ' Scratch values for the parse, adjust and format cycle that each arithmetic rule repeats.
        Dim fpCurValue As Single = 0
        Dim fpNewValue As Single = 0

        ' Starts True so that the first rule, which has no condition, always applies.
        Dim bIsRuleTrue As Boolean = True

        If bIsRuleTrue Then
            ' Replaces the caller's rc with the other assembly's value, so every later adjustment
            ' builds on this value.
            sCurValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")
            rc = sCurValue
            ' Logs rule 64714 as a Replace action, with the looked-up assembly and instruction
            ' names as its arguments.
            AddHistoryLogEntryVirtualFunctionRule(64714, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel3Width"})
        End If

        ' The CFNotSet flag starts set and is cleared after the first evaluation. Every later
        ' check of A11I521Cdr in this method therefore reads the cached CF_ value instead of
        ' calling CustomCondition again.
        If winProps.CFNotSet_A11I521Cdr Then
            winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cdr = False
        End If
        ' Rule 64715 applies only when A11I521Cdr is false.
        bIsRuleTrue = Not winProps.CF_A11I521Cdr

        If bIsRuleTrue Then
            sCurValue = ".0625"
            ' Each arithmetic rule follows this pattern. If both rc and the constant parse as
            ' Single, the constant is applied and rc is reformatted. For example, a width of "30"
            ' becomes 30 - 0.0625 = 29.9375. If the constant does not parse, rc is replaced by the
            ' constant text. If rc does not parse, an empty rc becomes an error message and
            ' non-empty text is left unchanged.
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue - fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                ' m_sError is filled with the rule number and the verb of the operation, so the
                ' message names the rule that could not work on an empty value.
                rc = String.Format(m_sError, "64715", "subtract from")
            End If
            ' The history entry is written even when no arithmetic happened, and it records
            ' whatever rc now holds.
            AddHistoryLogEntryStandardValueRule(64715, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".0625")
        End If

        ' Rule 64716 applies when either of two chains holds: A11I517C4, not A11I483Cas and
        ' ICAP483, or A11I517C3, not A11I482Cas and ICAP482. Each chain stops at its first false
        ' link.
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        bIsRuleTrue = winProps.CF_A11I517C4

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bIsRuleTrue = Not winProps.CF_A11I483Cas
        End If

        If bIsRuleTrue Then
            If winProps.CFNotSet_ICAP483 Then
                winProps.CF_ICAP483 = CustomCondition("ICAP483", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP483 = False
            End If
            bIsRuleTrue = winProps.CF_ICAP483
        End If

        ' The second chain is evaluated only when the first chain failed, which makes the two
        ' chains an OR.
        If Not bIsRuleTrue Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            bIsRuleTrue = winProps.CF_A11I517C3

            If bIsRuleTrue Then
                If winProps.CFNotSet_A11I482Cas Then
                    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cas = False
                End If
                bIsRuleTrue = Not winProps.CF_A11I482Cas
            End If

            If bIsRuleTrue Then
                If winProps.CFNotSet_ICAP482 Then
                    winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_ICAP482 = False
                End If
                bIsRuleTrue = winProps.CF_ICAP482
            End If
        End If

        ' Subtracts 0.616. If both earlier subtraction rules applied to 30, the value is 30 -
        ' 0.0625 - 0.616 = 29.3215.
        If bIsRuleTrue Then
            sCurValue = ".616"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue - fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64716", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64716, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".616")
        End If


        ' Sets the rule context on oRule to rule 64717 before the question answer is read through
        ' it.
        oRule.SetMainProperties(64717, 0, 727, 0, 0, 0)
        ' Rule 64717 holds when the answer is exactly "Inswing" with A11I521Csl and
        ' IsHingedOnRightSL, or exactly "Outswing" with A11I521Csl and IsHingedOnLeftSL. The
        ' string comparison is exact, so any other answer fails both chains.
        bIsRuleTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.BuildMethod, "Unit Type", "Swing Orientation")) = "Inswing"

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bIsRuleTrue = winProps.CF_A11I521Csl
        End If

        If bIsRuleTrue Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            bIsRuleTrue = winProps.CF_IsHingedOnRightSL
        End If

        ' The Outswing chain is tried only when the Inswing chain failed. It reads the question
        ' again through the same oRule.
        If Not bIsRuleTrue Then
            bIsRuleTrue = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.BuildMethod, "Unit Type", "Swing Orientation")) = "Outswing"

            If bIsRuleTrue Then
                If winProps.CFNotSet_A11I521Csl Then
                    winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csl = False
                End If
                bIsRuleTrue = winProps.CF_A11I521Csl
            End If

            If bIsRuleTrue Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                bIsRuleTrue = winProps.CF_IsHingedOnLeftSL
            End If
        End If

        ' Adds 0.125. For example, 29.9375 becomes 30.0625.
        If bIsRuleTrue Then
            sCurValue = ".125"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue + fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64717", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64717, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".125")
        End If

        ' Rule 64718 holds when any of these is true: A11I521Csa without A11I521Csl, A11I521Cac
        ' without A11I521Csl, or A11I521Cdr alone.
        If winProps.CFNotSet_A11I521Csa Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        bIsRuleTrue = winProps.CF_A11I521Csa

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bIsRuleTrue = Not winProps.CF_A11I521Csl
        End If

        ' The second alternative is checked only when the first failed. A11I521Csl is already
        ' cached by this point whenever the first alternative reached it.
        If Not bIsRuleTrue Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bIsRuleTrue = Not winProps.CF_A11I521Csl

            If bIsRuleTrue Then
                If winProps.CFNotSet_A11I521Cac Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = False
                End If
                bIsRuleTrue = winProps.CF_A11I521Cac
            End If
        End If

        ' The last alternative, A11I521Cdr, is the cached result from the top of the method unless
        ' the first rule's check was skipped, which never happens here.
        If Not bIsRuleTrue Then
            If winProps.CFNotSet_A11I521Cdr Then
                winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cdr = False
            End If
            bIsRuleTrue = winProps.CF_A11I521Cdr
        End If

        If bIsRuleTrue Then
            sCurValue = ".125"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue + fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64718", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64718, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".125")
        End If

        ' Rule 64719 depends only on A11I521Cac. When A11I521Cac holds and A11I521Csl does not,
        ' rules 64718 and 64719 both add 0.125, which adds 0.25 in total.
        If winProps.CFNotSet_A11I521Cac Then
            winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cac = False
        End If
        bIsRuleTrue = winProps.CF_A11I521Cac

        If bIsRuleTrue Then
            sCurValue = ".125"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue + fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64719", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64719, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".125")
        End If

        ' Rule 64720 holds for A11I517C4 with ICAP482 and without A11I482Cas. It uses the same
        ' 0.616 subtraction as the second chain of rule 64716, but for the C4 case.
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        bIsRuleTrue = winProps.CF_A11I517C4

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bIsRuleTrue = Not winProps.CF_A11I482Cas
        End If

        If bIsRuleTrue Then
            If winProps.CFNotSet_ICAP482 Then
                winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP482 = False
            End If
            bIsRuleTrue = winProps.CF_ICAP482
        End If

        If bIsRuleTrue Then
            sCurValue = ".616"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue - fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64720", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64720, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".616")
        End If

        ' Rule 64721 depends only on A11I517C3 and subtracts 0.522. For example, 30.0625 becomes
        ' 29.5405.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        bIsRuleTrue = winProps.CF_A11I517C3

        If bIsRuleTrue Then
            sCurValue = ".522"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue - fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64721", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64721, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".522")
        End If

        ' Rule 64731 needs A11I517C4 and A11I482Cas together. This is the complement of the
        ' A11I482Cas test in rule 64720, so at most one of the two rules applies under A11I517C4.
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        bIsRuleTrue = winProps.CF_A11I517C4

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bIsRuleTrue = winProps.CF_A11I482Cas
        End If

        ' Adds 1.375. For example, 28.9375 becomes 30.3125.
        If bIsRuleTrue Then
            sCurValue = "1.375"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue + fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64731", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64731, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Value, "1.375")
        End If

        ' Tests the same pair of conditions as rule 64731 in reverse order. When both hold, the
        ' value already raised by 1.375 is passed to the helper for rule 64737.
        If winProps.CFNotSet_A11I482Cas Then
            winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I482Cas = False
        End If
        bIsRuleTrue = winProps.CF_A11I482Cas

        If bIsRuleTrue Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bIsRuleTrue = winProps.CF_A11I517C4
        End If

        If bIsRuleTrue Then
            ' The helper receives the running value and the shared winProps cache, and its return
            ' value replaces rc outright.
            rc = GetWindowInstructionValue_Case727_R64737(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' When A11I521Cdr holds, the helper for rule 64748 takes over the running value in the
        ' same way.
        If winProps.CFNotSet_A11I521Cdr Then
            winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cdr = False
        End If
        bIsRuleTrue = winProps.CF_A11I521Cdr

        If bIsRuleTrue Then
            rc = GetWindowInstructionValue_Case727_R64748(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        ' Rule 64745 is the opposite of the A11I521Cdr branch just above. It repeats the 0.0625
        ' subtraction of rule 64715, so when A11I521Cdr is false the two rules take off 0.125 in
        ' total. For example, 30 becomes 29.875 if no other rule applies.
        If winProps.CFNotSet_A11I521Cdr Then
            winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cdr = False
        End If
        bIsRuleTrue = Not winProps.CF_A11I521Cdr

        ' This runs after both helper calls, so it works on whatever value they returned.
        If bIsRuleTrue Then
            sCurValue = ".0625"
            If FormatAsSingle(rc, fpCurValue) Then
                If FormatAsSingle(sCurValue, fpNewValue) Then
                    fpCurValue = fpCurValue - fpNewValue
                    rc = SingleToString(fpCurValue)
                Else
                    rc = sCurValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64745", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64745, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, ".0625")
        End If
        ' Returns the final text. Callers get a formatted number, the error message, or unparsed
        ' text passed through from an earlier step.
        Return rc
    End Function

#End Region
End Class
