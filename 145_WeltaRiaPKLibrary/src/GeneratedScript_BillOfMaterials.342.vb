' Computes bill-of-materials instruction values for a window as strings by chaining rule steps.
' Each case method builds a BOMRule and a window info object from the source window, then seeds a
' running value from a window dimension or from another instruction of the current assembly. It
' then applies constant adds, subtracts, divides or overrides, chosen by product type, series,
' assembly id or question answers. The _R helper methods take that running value as rc, may change
' it, and return it, so the order in which a case calls them is the order the arithmetic happens.
' Every applied step writes a history log entry with its rule id, action and resulting value.
Option Strict Off
Option Explicit On
Imports WeltaRia
Imports ZALDETIA.DataAccessClass

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instructions"


    ''' <summary>
    ''' Adjusts the frame width by a constant that depends on the base product type. The incoming rc
    ''' is discarded, because the first block always overwrites it with the frame width read from
    ''' oAttributes.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R72117(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV632, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        If True Then
            sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(72116, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "Get Dimension Value (Window)", "Frame Width")
        End If
        ' The product type checks are separate Ifs on the same running value. With a frame width
        ' of 36, a DH window gives 36 - 1.25 = 34.75 and an XO window gives 36 + 0.5625 = 36.5625.
        ' A window of any other base type keeps 36.
        If winProps.iBasePType = ProductTypes.DH Then 'DH
            sValue = "1.25"
            ' When rc and the constant both parse as Single, the constant is applied. If the
            ' constant fails to parse, rc becomes the constant text. If rc fails to parse and is
            ' empty, rc becomes an m_sError message carrying the rule id and the operation
            ' wording. A non-empty rc that does not parse passes through unchanged. The history
            ' entry below is written in every one of these outcomes.
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "72118", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(72118, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "1.25")
        End If
        If winProps.iBasePType = ProductTypes.XO Then 'XO
            sValue = "0.5625"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue + dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "72119", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(72119, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "0.5625")
        End If
        ' Example for FG: a frame width of 36 becomes 35.
        If winProps.iBasePType = ProductTypes.FG Then 'FG
            sValue = "1"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "72120", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(72120, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 0.4375 from the running value, but only for assemblies 135, 178, 132 and 171,
    ''' logging under rule 68330. Any other assembly gets rc back untouched. Example: 24 becomes
    ''' 23.5625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R68331(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV632, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        If AssemblyID = 135 OrElse AssemblyID = 178 OrElse AssemblyID = 132 OrElse AssemblyID = 171 Then
            sValue = "0.4375"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "68330", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(68330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "0.4375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Makes the same 0.4375 deduction for the same four assemblies as the 68331 helper, but logs
    ''' under rule 73487, so the history shows which instruction applied it. Example: 30.5 becomes
    ''' 30.0625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R73488(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV632, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        If AssemblyID = 135 OrElse AssemblyID = 178 OrElse AssemblyID = 132 OrElse AssemblyID = 171 Then
            sValue = "0.4375"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "73487", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(73487, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "0.4375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Produces a fixed 31.5 for assemblies 132 and 171. For every other assembly it takes a
    ''' decreased frame width, subtracts 3.125 and halves the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case632_R66951(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV632, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        If AssemblyID = 132 OrElse AssemblyID = 171 Then
            sValue = "31.5"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(66950, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "31.5")
        End If
        ' The two assembly tests are exact complements, so exactly one branch runs and the
        ' incoming rc is replaced in every case.
        If AssemblyID <> 132 AndAlso AssemblyID <> 171 Then
            sValue = Me.DecreaseWindowDimensionValue(oAttributes, "Frame Width", "31.5")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(66955, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "Decrease Dimension Value (Window)", "Frame Width", "31.5")
            ' Example: if the decreased frame width comes back as 40, subtracting 3.125 gives
            ' 36.875 and halving gives 18.4375.
            sValue = "3.125"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "66956", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66956, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "3.125")
            sValue = "2"
            ' The division runs on whatever the subtraction left. A non-empty value that does not
            ' parse, such as a value already replaced by an error message, is carried through
            ' unchanged.
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue / dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "66957", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66957, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.String, "2")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Entry point for instruction 789. It starts from the Slider Sash Width instruction of the
    ''' current assembly and applies a series-specific deduction through the 70875 helper. It then
    ''' divides by 6, rounds upward, and finally lets a custom condition override the result with 4.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case789(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim theRetVal As String = String.Empty
        Dim oRuleWindow As AWindow = SourceWindow
        Dim AppliedWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        ' The rule object carries the window, its parent wrapping and its grille app, so the
        ' helper and the rule variable lookups see the same context.
        AppliedWrapping = oRuleWindow.ParentWrapping
        CurrentGrilleApp = oRuleWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oRuleWindow
        oRule.Wrapping = AppliedWrapping
        oRule.GrilleApp = CurrentGrilleApp
        Dim sSValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim winProps As WindowInfo_WNAIV789 = New WindowInfo_WNAIV789(oRuleWindow)
        ' oAttributes ties lookups to this window and assembly. Both the other-assembly lookup and
        ' the custom condition depend on it.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            sSValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            theRetVal = sSValue
            Me.AddHistoryLogEntryVirtualFunctionRule(67917, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
        End If
        ' Only series 19, 2, 6, 24 and 23 go through the 70875 deduction. For other series the
        ' sash width reaches the division unchanged.
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 Then
            theRetVal = GetWindowInstructionValue_Case789_R70875(AssemblyID, InstructionID, theRetVal, oRule, winProps, oAttributes)
        End If
        If True Then
            sSValue = "6"
            ' The division must come after the deduction. Example: a sash width of 30 with the
            ' deduction gives 25.8125 / 6 ≈ 4.302, which Me.Round then moves upward with a step of
            ' 1. Without the deduction, 30 / 6 = 5.
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue / dTempV
                    dValue = Me.Round(dValue, 1.0!, RoundingDirections.Up)
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "67922", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67922, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.String, "6")
        End If
        ' The CFNotSet flag makes IsCallWidth410 evaluate once and stores the answer on winProps.
        ' Later reads in this call reuse it instead of calling CustomCondition again.
        If winProps.CFNotSet_IsCallWidth410 Then
            winProps.CF_IsCallWidth410 = Me.CustomCondition("IsCallWidth410", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsCallWidth410 = False
        End If
        ' This override comes last, so when the condition holds the result is 4 regardless of the
        ' sash width arithmetic above.
        If winProps.CF_IsCallWidth410 Then
            sSValue = "4"
            theRetVal = sSValue
            Me.AddHistoryLogEntryStandardValueRule(70417, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "4")
        End If
        Return theRetVal
    End Function

    ''' <summary>
    ''' Subtracts 4.1875 from the running value for XO windows whose operating panel answer is
    ''' Center Panel Operating Left or Right. Other windows return rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case789_R70875(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV789, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        ' The rule properties are set to 70874 and 789 before the question variables are read
        ' through CSRuleVariableValue with this rule.
        oRule.SetMainProperties(70874, , 789)
        ' AndAlso binds tighter than OrElse, so the test reads as XO with Left, or XO with Right.
        ' The question value is fetched separately for each side. Example: 30 becomes 25.8125.
        If winProps.iPType = ProductTypes.XO AndAlso CStr(Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Left" OrElse winProps.iPType = ProductTypes.XO AndAlso CStr(Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Right" Then
            sValue = "4.1875"
            If (Me.FormatAsSingle(rc, dValue)) Then
                If (Me.FormatAsSingle(sValue, dTempV)) Then
                    dValue = dValue - dTempV
                    rc = Me.SingleToString(dValue)
                Else : rc = sValue
                End If
            ElseIf (rc.Length = 0) Then : rc = String.Format(m_sError, "70874", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(70874, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "4.1875")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns a screen side code: L, R, LR, or an empty string when no block matches. Blocks run
    ''' in order, and a later match overwrites an earlier one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case913(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim theRetVal As String = String.Empty
        Dim oRuleWindow As AWindow = SourceWindow
        Dim AppliedWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        AppliedWrapping = oRuleWindow.ParentWrapping
        CurrentGrilleApp = oRuleWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oRuleWindow
        oRule.Wrapping = AppliedWrapping
        oRule.GrilleApp = CurrentGrilleApp
        Dim sTemp As String = String.Empty
        Dim winProps As WindowInfo_WNAIV913 = New WindowInfo_WNAIV913(oRuleWindow)
        If True Then
            ' Each block first sets the rule properties to its own rule id (71686, 71687, 71688),
            ' so the variable lookups in that block run under that id.
            oRule.SetMainProperties(71686, , 913)
            ' Any of three answers selects L: the screen side question answered Left, or either
            ' operating panel answer naming a left operating panel.
            If "Left" = CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) OrElse "Left Operating Panel (Exterior View)" = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) OrElse "Left Operating Panel (Exterior View 3LITE)" = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) Then
                sTemp = "L"
                theRetVal = sTemp
                Me.AddHistoryLogEntryStandardValueRule(71686, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "L")
            End If
        End If
        If True Then
            oRule.SetMainProperties(71687, , 913)
            ' The same test mirrored for the right side. If both side tests match, R replaces the
            ' L set above.
            If "Right" = CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) OrElse "Right Operating Panel (Exterior View)" = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) OrElse "Right Operating Panel (Exterior View 3LITE)" = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) Then
                sTemp = "R"
                theRetVal = sTemp
                Me.AddHistoryLogEntryStandardValueRule(71687, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "R")
            End If
        End If
        If True Then
            oRule.SetMainProperties(71688, , 913)
            ' An FG base product type or a Two Sliding Screens answer yields LR. Because this
            ' block is checked last, it wins over a single side chosen above.
            If winProps.iBasePType = ProductTypes.FG OrElse "Two Sliding Screens" = CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", RuleVariableTypes.Question, winProps.QV5_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) Then
                sTemp = "LR"
                theRetVal = sTemp
                Me.AddHistoryLogEntryStandardValueRule(71688, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "LR")
            End If
        End If
        Return theRetVal
    End Function

    ''' <summary>
    ''' Derives a length from the finished Slider Security Bar Length of the current assembly by
    ''' subtracting 0.9375. Example: 30 gives 29.0625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case915(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim theRetVal As String = String.Empty
        Dim oRuleWindow As AWindow = SourceWindow
        Dim AppliedWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        AppliedWrapping = oRuleWindow.ParentWrapping
        CurrentGrilleApp = oRuleWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oRuleWindow
        oRule.Wrapping = AppliedWrapping
        oRule.GrilleApp = CurrentGrilleApp
        Dim sSValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            sSValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Security Bar Length (Finished)")
            theRetVal = sSValue
            Me.AddHistoryLogEntryVirtualFunctionRule(71706, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Security Bar Length (Finished)")
            sSValue = "0.9375"
            ' If the looked-up length is empty, the result is the m_sError message for rule 71707
            ' rather than a number.
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue - dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71707", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71707, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "0.9375")
        End If
        Return theRetVal
    End Function

    ''' <summary>
    ''' Entry point for instruction 914. It starts from the current assembly's frame width and
    ''' passes it through an ordered chain. First come a series add-on and a DH halving, then an
    ''' optional center-panel helper, then an XO third or an FG add-and-quarter. Series deductions
    ''' follow, and finally an optional helper for left and right operating panels.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case914(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim theRetVal As String = String.Empty
        Dim oRuleWindow As AWindow = SourceWindow
        Dim AppliedWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        AppliedWrapping = oRuleWindow.ParentWrapping
        CurrentGrilleApp = oRuleWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oRuleWindow
        oRule.Wrapping = AppliedWrapping
        oRule.GrilleApp = CurrentGrilleApp
        Dim sSValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dTempV As Single = 0
        Dim winProps As WindowInfo_WNAIV914 = New WindowInfo_WNAIV914(oRuleWindow)
        Dim oAttributes As BOMLookupRoutineAttributes
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            sSValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            theRetVal = sSValue
            Me.AddHistoryLogEntryVirtualFunctionRule(71697, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")
        End If
        ' Series 21 to 24 add 0.125 before any division, so the add-on is divided along with the
        ' width. These same series also receive one of the deductions further down.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            sSValue = "0.125"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue + dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "88571", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(88571, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "0.125")
        End If
        ' DH halves the width here. XO and FG get their own divisors below, so each base type is
        ' split by its own count.
        If winProps.iBasePType = ProductTypes.DH Then 'DH
            sSValue = "2"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue / dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71698", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71698, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.String, "2")
        End If
        ' The rule properties are set to 71702 whether or not the center-panel helper runs, and
        ' the question lookups below use that rule.
        oRule.SetMainProperties(71702)
        If CStr(Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Left" OrElse CStr(Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Right" Then
            theRetVal = GetWindowInstructionValue_Case914_R71702(AssemblyID, InstructionID, theRetVal, oRule, winProps, oAttributes)
        End If
        ' Example for XO in series 2 with a frame width of 72, when the center-panel helper is not
        ' taken: 72 / 3 = 24, then the series 2 deduction gives 24 - 3.125 = 20.875.
        If winProps.iBasePType = ProductTypes.XO Then 'XO
            sSValue = "3"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue / dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71699", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71699, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.String, "3")
        End If
        ' FG adds 2.5625 and only then divides by 4. Example: a width of 60 becomes 62.5625 / 4 =
        ' 15.640625. In series 5 it then drops to 13.515625.
        If winProps.iBasePType = ProductTypes.FG Then 'FG
            sSValue = "2.5625"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue + dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71704", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71704, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "2.5625")
            sSValue = "4"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue / dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71700", "divide by")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71700, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.String, "4")
        End If
        ' The series deductions run after all the division steps, so they come off the divided
        ' width. Series 5 and 21 deduct 2.125, 4 and 22 deduct 2.875, and 2, 19, 6, 23 and 24
        ' deduct 3.125.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            sSValue = "2.125"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue - dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71708", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71708, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "2.125")
        End If
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
            sSValue = "2.875"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue - dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71709", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71709, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "2.875")
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            sSValue = "3.125"
            If (Me.FormatAsSingle(theRetVal, dValue)) Then
                If (Me.FormatAsSingle(sSValue, dTempV)) Then
                    dValue = dValue - dTempV
                    theRetVal = Me.SingleToString(dValue)
                Else : theRetVal = sSValue
                End If
            ElseIf (theRetVal.Length = 0) Then : theRetVal = String.Format(m_sError, "71710", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(71710, theRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.String, "3.125")
        End If
        ' The rule properties are switched to 85244 before the final question test. The 85244
        ' helper therefore receives a rule set to that id, along with the fully adjusted running
        ' value.
        oRule.SetMainProperties(85244)
        If "Left & Right Operating Panels" = CStr(Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)"))) Then
            theRetVal = GetWindowInstructionValue_Case914_R85244(AssemblyID, InstructionID, theRetVal, oRule, winProps, oAttributes)
        End If
        ' If the seed lookup returned an empty value, every step above leaves an error message or
        ' passes one along, so the caller gets text rather than a number.
        Return theRetVal
    End Function



#End Region 'Window Instructions

End Class
