' Computes bill-of-materials instruction values for a window as strings, inside a partial class
' derived from NonCS_BillOfMaterials. Case 927 picks a two-letter code from the series and
' assembly IDs, and a later assembly check can overwrite the earlier choice. Case 632 builds a
' number from the window's frame width in stages: a starting value, a series-specific helper that
' restarts from the frame width and adds or subtracts fixed offsets by iBasePType, division by 2,
' 3 or 4, and then a second series pass. Every helper takes rc in and returns it, so the order of
' the calls is the order of the adjustments, and each applied step writes a history log entry
' holding the value after that step.
Imports System.Windows.Forms
Imports System.Math
Imports WeltaRia.PKLibrary.BOMWizardImp
Imports WeltaRia.PKLibrary.BOMWizardImp.BOMRules
Imports WeltaRia.PKLibrary.NonCS_PartsLists
Imports WeltaRia.PKLibrary.NonCS_Configuration
Imports WeltaRia.PKLibrary.Common.ItemTypes
Imports WeltaRia.PKLibrary.NonCS_SngTask
Imports WeltaRia.PKLibrary.CustomProcedures
Imports WeltaRia.PKLibrary.Common
Imports WeltaRia.PKLibrary.PartsList
Imports WeltaRia.PKLibrary.Managers



Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the case 927 code. Series 1 or 18 go through R72208 and every other series goes
    ''' through R72210; the two tests are exact complements, so exactly one helper runs. For
    ''' assemblies 172 to 175, "MO" then replaces whatever the helpers produced, and for assemblies
    ''' no branch matches, rc comes back as passed in. Example: series 5 with assembly 170 gives
    ''' "FX", and series 18 with assembly 173 gives "MO" from the final check.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72207(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV927) As String

        Dim strAlphabetic As String = String.Empty
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) = True Then
            rc = Me.GetWindowInstructionValue_Case927_R72208(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        If Not (winProps.iSeriesID = 1) AndAlso Not (winProps.iSeriesID = 18) = True Then
            rc = Me.GetWindowInstructionValue_Case927_R72210(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        ' Runs after the series helpers, so for these four assemblies it wins over any earlier
        ' value.
        If AssemblyID = 173 OrElse AssemblyID = 175 OrElse AssemblyID = 172 OrElse AssemblyID = 174 = True Then
            strAlphabetic = "MO"
            rc = strAlphabetic
            ' The entry records rule 72212 with the new value, so the history shows this override
            ' apart from the helper's own entry.
            Me.AddHistoryLogEntryStandardValueRule(72212, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "MO")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Branch for series 1 and 18: assemblies 130, 131, 169 and 170 get "MO" and a rule 72206 log
    ''' entry; any other assembly returns rc untouched and logs nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72208(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV927) As String

        Dim strAlphabetic As String = String.Empty
        If AssemblyID = 170 OrElse AssemblyID = 169 OrElse AssemblyID = 131 OrElse AssemblyID = 130 = True Then
            strAlphabetic = "MO"
            rc = strAlphabetic
            Me.AddHistoryLogEntryStandardValueRule(72206, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "MO")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Covers the same assembly set as R72208 but for all other series, yielding "FX" and logging
    ''' rule 72209; otherwise rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72210(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV927) As String

        Dim strAlphabetic As String = String.Empty
        If AssemblyID = 170 OrElse AssemblyID = 169 OrElse AssemblyID = 131 OrElse AssemblyID = 130 = True Then
            strAlphabetic = "FX"
            rc = strAlphabetic
            Me.AddHistoryLogEntryStandardValueRule(72209, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "FX")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Builds the case 632 value for SourceWindow. oRule carries the window, its parent wrapping
    ''' and its grille app into the helpers' rule-variable lookups. winProps holds the window's
    ''' series, iPType, iBasePType and cached custom conditions. oAttributes is the lookup context
    ''' handed to the dimension functions. The steps run in a fixed order: starting value, series
    ''' helper, division by iBasePType, second series pass, then the IsCallWidth8 rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim end_w As AWindow = SourceWindow
        Dim end_w_wrapping As MIREVELWrapping = Nothing
        Dim end_w_grilleapp As AGrilleApp = Nothing
        end_w_wrapping = end_w.ParentWrapping
        end_w_grilleapp = end_w.Grilleapp
        ' The same oRule object goes to every helper below, and they re-stamp it with
        ' SetMainProperties before their lookups.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = end_w
        oRule.Wrapping = end_w_wrapping
        oRule.GrilleApp = end_w_grilleapp
        Dim result As String = String.Empty
        Dim sngValue As Single = 0
        Dim sngOperand As Single = 0
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV632(end_w)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' This is the unconditional starting value. It survives only for series that none of the
        ' helpers below handle, because R68759, R66904 and R66766 each start again from the plain
        ' frame width.
        If True Then
            result = Me.DecreaseWindowDimensionValue(oAttributes, "Frame Width", "4")
            rc = result
            Me.AddHistoryLogEntryVirtualFunctionRule(53161, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "Decrease Dimension Value (Window)", _
                "Frame Width", "4")
        End If
        ' The four series groups tested here share no value, so at most one of these helpers runs
        ' for a given window.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rc = Me.GetWindowInstructionValue_Case632_R68759(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            rc = Me.GetWindowInstructionValue_Case632_R66904(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 1 Then
            rc = Me.GetWindowInstructionValue_Case632_R66766(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 18 Then
            rc = Me.GetWindowInstructionValue_Case632_R72117(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Divides by iBasePType: 24 halves the value, 25 divides it by 3 and 26 by 4; other base
        ' types skip this step. Every arithmetic step in this class follows one pattern. When rc
        ' parses as a Single, the operand is applied and rc is reformatted. If the operand fails
        ' to parse, rc becomes the operand text. If rc fails to parse and is empty, it becomes
        ' m_sError formatted with the rule number and verb. A non-empty, non-numeric rc passes
        ' through unchanged. Example: rc "36" with base type 24 gives "18".
        If winProps.iBasePType = 24 Then
            result = "2"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue /= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "53162", "divide by")
            End If
            ' The entry is logged whether or not the division happened, so a failed parse still
            ' leaves an entry carrying the error text or the unchanged rc.
            Me.AddHistoryLogEntryStandardValueRule(53162, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiDivide, BomHistoryTargets.laiParameter, "2")
        End If
        ' Trace for base type 25: series 23 with frame width 40 reaches this point as 39.0625 (see
        ' R68759) and leaves as about 13.02.
        If winProps.iBasePType = 25 Then
            result = "3"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue /= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66763", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66763, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiDivide, BomHistoryTargets.laiParameter, "3")
        End If
        ' Base type 26 divides by 4; for example, 46 becomes 11.5.
        If winProps.iBasePType = 26 Then
            result = "4"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue /= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66764", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66764, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiDivide, BomHistoryTargets.laiParameter, "4")
        End If
        ' The second series pass runs after the division, so these helpers receive the already
        ' divided value.
        If winProps.iSeriesID = 1 Then
            rc = Me.GetWindowInstructionValue_Case632_R68331(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 18 Then
            rc = Me.GetWindowInstructionValue_Case632_R73488(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' IsCallWidth8 is a custom condition evaluated lazily: only for iPType 25 on series 1, and
        ' only while CFNotSet_IsCallWidth8 is still true. Later checks against the same winProps
        ' therefore reuse the cached CF_IsCallWidth8.
        If winProps.iPType = 25 AndAlso winProps.iSeriesID = 1 = True Then
            If winProps.CFNotSet_IsCallWidth8 Then
                winProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsCallWidth8 = False
            End If
        End If
        ' For any other iPType or series, AndAlso stops before CF_IsCallWidth8 is read, so the
        ' flag is only consulted after the block above has filled it.
        If winProps.iPType = 25 AndAlso winProps.iSeriesID = 1 AndAlso winProps.CF_IsCallWidth8 Then
            rc = Me.GetWindowInstructionValue_Case632_R66951(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Handles series 2, 19, 6, 23 and 24. It restarts from the frame width and adds 0.125 for
    ''' series 23 or 24. It then applies offsets by iBasePType: for 25, minus 4 when the operating
    ''' panel answer is center left or right, then plus 2.9375; for 26, plus 2.5625; for 27, minus
    ''' 3.125. Example: series 23, base type 25, answer "Center Panel Operating Left" and width 40
    ''' give 40.125, then 36.125, then 39.0625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R68759(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV632, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim result As String = String.Empty
        Dim sngValue As Single = 0
        Dim sngOperand As Single = 0
        ' This repeats the caller's series test, so it always holds when reached from Case632, and
        ' the frame width always replaces the incoming rc.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 = True Then
            result = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = result
            Me.AddHistoryLogEntryVirtualFunctionRule(68758, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "Get Dimension Value (Window)", _
                "Frame Width")
        End If
        ' The 0.125 is added before any base-type offset, so every later step starts from the
        ' widened value.
        If winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 = True Then
            result = "0.125"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue += sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "88484", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(88484, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiAdd, BomHistoryTargets.laiParameter, "0.125")
        End If
        ' oRule is stamped with rule 70972 and case 632 before the question-variable lookups that
        ' receive it. The lookup runs only when iBasePType is 25 because AndAlso short-circuits.
        ' It can run twice when the first answer is not center left.
        oRule.SetMainProperties(70972, 0, 632, 0, 0, 0)
        If winProps.iBasePType = 25 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" = True OrElse winProps.iBasePType = 25 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" = True Then
            result = "4"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "70972", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(70972, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "4")
        End If
        ' Applies to every base-type-25 window whatever the panel answer, after the conditional 4
        ' has been taken off. A center left panel on a width of 40 nets -1.0625, while other
        ' panels net +2.9375.
        If winProps.iBasePType = 25 Then
            result = "2.9375"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue += sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "68761", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(68761, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiAdd, BomHistoryTargets.laiParameter, "2.9375")
        End If
        ' Base types 25, 26 and 27 are mutually exclusive, so only one of the remaining offsets
        ' applies.
        If winProps.iBasePType = 26 Then
            result = "2.5625"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue += sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "68762", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(68762, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiAdd, BomHistoryTargets.laiParameter, "2.5625")
        End If
        If winProps.iBasePType = 27 Then
            result = "3.125"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "72433", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(72433, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "3.125")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Handles series 4, 5, 21 and 22. It restarts from the frame width; for series 21 and 22 only,
    ''' it adds 0.125, plus 0.0625 when iBasePType is 25 and the panel answer is center left or
    ''' right. Subtractions follow by iBasePType: 24 takes off 2.125; 25 takes off 1.8125, plus
    ''' another 1.4375 for a center left or right panel; 26 takes off 1.6875; 27 takes off 3.9375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R66904(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV632, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim result As String = String.Empty
        Dim sngValue As Single = 0
        Dim sngOperand As Single = 0
        If True Then
            ' Unconditional here, so series 4 and 5 also start from the plain frame width.
            result = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = result
            Me.AddHistoryLogEntryVirtualFunctionRule(66903, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "Get Dimension Value (Window)", _
                "Frame Width")
        End If
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 = True Then
            result = "0.125"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue += sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "88483", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(88483, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiAdd, BomHistoryTargets.laiParameter, "0.125")
        End If
        oRule.SetMainProperties(89348, 0, 632, 0, 0, 0)
        ' The four OR'd clauses cover every pairing of series 21 or 22 with left or right, so the
        ' net test is base type 25, series 21 or 22, and a center left or right panel. Series 4
        ' and 5 never get this 0.0625.
        If winProps.iBasePType = 25 AndAlso winProps.iSeriesID = 22 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" = True OrElse winProps.iBasePType = 25 AndAlso winProps.iSeriesID = 21 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" = True OrElse winProps.iBasePType = 25 AndAlso winProps.iSeriesID = 21 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" = True OrElse winProps.iBasePType = 25 AndAlso winProps.iSeriesID = 22 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" = True Then
            result = "0.0625"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue += sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "89348", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(89348, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiAdd, BomHistoryTargets.laiParameter, "0.0625")
        End If
        If winProps.iBasePType = 24 Then
            result = "2.125"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66905", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66905, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "2.125")
        End If
        ' Example for series 22, base type 25, a center right panel and width 48: 48.125 after the
        ' 0.125, 48.1875 after the 0.0625, 46.375 here, 44.9375 after the 1.4375 below, and about
        ' 14.98 after the caller divides by 3.
        If winProps.iBasePType = 25 Then
            result = "1.8125"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "67652", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67652, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "1.8125")
        End If
        ' Re-stamps oRule so the lookups below receive it carrying rule 70971 instead of 89348.
        oRule.SetMainProperties(70971, 0, 632, 0, 0, 0)
        If winProps.iBasePType = 25 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" = True OrElse winProps.iBasePType = 25 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.laiQuestionVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.laiCorePartsListSection, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" = True Then
            result = "1.4375"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "70971", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(70971, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "1.4375")
        End If
        If winProps.iBasePType = 26 Then
            result = "1.6875"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "67653", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67653, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "1.6875")
        End If
        ' Case632 does not divide for base type 27, so this offset is the last change before the
        ' second series pass.
        If winProps.iBasePType = 27 Then
            result = "3.9375"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "72431", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(72431, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "3.9375")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Handles series 1 only. It restarts from the frame width and subtracts 2.375, 0.625 or 2.4375
    ''' for iBasePType 24, 25 or 26; other base types return the frame width unchanged. Example:
    ''' width 36 with base type 24 gives 33.625, which Case632 then halves to 16.8125.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R66766(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV632, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim result As String = String.Empty
        Dim sngValue As Single = 0
        Dim sngOperand As Single = 0
        If True Then
            result = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = result
            Me.AddHistoryLogEntryVirtualFunctionRule(66765, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiCondition, BomHistoryTargets.laiParameter, "Get Dimension Value (Window)", _
                "Frame Width")
        End If
        If winProps.iBasePType = 24 Then
            result = "2.375"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66767", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66767, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "2.375")
        End If
        ' In Case632 this value can then be divided by 3, passed through R68331 and, if iPType is
        ' also 25 and IsCallWidth8 holds, passed through R66951.
        If winProps.iBasePType = 25 Then
            result = "0.625"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66768", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66768, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "0.625")
        End If
        ' An iBasePType of 26 takes off 2.4375 here and is divided by 4 later, so a width of 40
        ' ends at about 9.39 before R68331.
        If winProps.iBasePType = 26 Then
            result = "2.4375"
            If Me.FormatAsSingle(rc, sngValue) Then
                If Me.FormatAsSingle(result, sngOperand) Then
                    sngValue -= sngOperand
                    rc = Me.SingleToString(sngValue)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "66769", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66769, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.laiSubtract, BomHistoryTargets.laiParameter, "2.4375")
        End If
        Return rc

    End Function

End Class
