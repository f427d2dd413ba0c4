' Works out bill-of-materials instruction values for window instruction cases 1005 and 1021 as a
' running text value, rc, that is passed down a chain of rule methods. Each rule method takes rc
' by value, adds a fixed amount when its conditions hold, writes a history entry for each amount
' it adds, and returns the new rc, so every caller must store the returned value. Results of named
' custom conditions are cached on the per-window info object through paired CFNotSet_/CF_ members,
' so methods further down the chain reuse results already worked out higher up. Before a rule's
' answer variables are read through CSRuleVariableValue, oRule.SetMainProperties is called with
' that rule's number. Case 1021 starts from a default of "0" and is then gated by custom
' conditions, the assembly number and the window series.
Imports ZALDETIA.Business
Imports ZALDETIA.DataObjects
Imports ZALDETIA.Business.ProductConfiguration
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Windows Instruction Groups "

    ''' <summary>
    ''' Adds width-based amounts to rc for case 1005 and then runs two nested rule groups (76791 and
    ''' 76443). The width groups are separate If blocks rather than an Else chain, so a window for
    ''' which several width conditions are true gets each matching amount added in turn.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1005_R76429(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, _
            ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNAIV1005, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sResult holds the amount to add as text. fSum receives the running total parsed from rc,
        ' and fValue receives the parsed amount.
        Dim sResult As String = String.Empty
        ' Set up property of type of Single for adding values
        Dim fSum As Single = 0
        Dim fValue As Single = 0

        ' Cache pattern used throughout: a true CFNotSet_ flag means the condition has not been
        ' evaluated for this winProps yet. The first check stores the result in CF_ and clears the
        ' flag, so later checks here and in the nested rule methods read the stored value and do
        ' not call CustomCondition again.
        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim bResult As Boolean = winProps.CF_isCallFrameWidth4
        ' Widths 4, 5 and 6 are OR-ed with short-circuiting. Width 5 is evaluated only when width
        ' 4 is false, and width 6 only when both are false, so a condition that is never reached
        ' keeps its flag set for a later method to evaluate.
        If (Not bResult) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bResult = winProps.CF_isCallFrameWidth5
        End If
        If (Not bResult) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bResult = winProps.CF_isCallFrameWidth6
        End If

        ' Any of widths 4, 5 or 6 adds a single 540, not 540 per matching width.
        If (bResult) Then
            sResult = "540"
            ' Addition step: when FormatAsSingle accepts rc, the amount is parsed as well and the
            ' two are summed. For example, with rc "0" and width 4 true, 0 + 540 = 540, and rc
            ' becomes the SingleToString text for 540.
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    ' If the amount text is not accepted, the running value is replaced by the
                    ' amount text instead of being summed with it.
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                ' This branch runs only when rc is not accepted as a number. An empty rc becomes
                ' an error message built from m_sError with the rule number and "add to". A
                ' non-empty rc that is not numeric is left unchanged, and nothing is added to it.
                rc = String.Format(m_sError, "76428", "add to")
            End If
            ' The history entry is written whenever the width condition held, whatever the outcome
            ' of parsing. It records the resulting rc and the amount that was meant to be added
            ' under ADD/VALUE for rule 76428.
            AddHistoryLogEntryStandardValueRule(76428, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "540")
        End If

        ' Each remaining width is tested on its own. Width 7 adds 621, 8 adds 675, 9 adds 720, 10
        ' adds 780 and 12 adds 960. If both width 7 and width 8 hold, 621 + 675 = 1296 is added to
        ' rc.
        If (winProps.CFNotSet_isCallFrameWidth7) Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bResult = winProps.CF_isCallFrameWidth7
        If (bResult) Then
            sResult = "621"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76431", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76431, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "621")
        End If

        If (winProps.CFNotSet_isCallFrameWidth8) Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        bResult = winProps.CF_isCallFrameWidth8
        If (bResult) Then
            sResult = "675"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76432", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76432, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "675")
        End If

        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bResult = winProps.CF_isCallFrameWidth9
        If (bResult) Then
            sResult = "720"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76433", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76433, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "720")
        End If

        If (winProps.CFNotSet_isCallFrameWidth10) Then
            winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth10 = False
        End If
        bResult = winProps.CF_isCallFrameWidth10
        If (bResult) Then
            sResult = "780"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76434", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76434, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "780")
        End If

        If (winProps.CFNotSet_isCallFrameWidth12) Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bResult = winProps.CF_isCallFrameWidth12
        If (bResult) Then
            sResult = "960"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76435", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76435, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "960")
        End If

        ' Sets oRule to rule 76791 before its answer variables are read, so that the
        ' CSRuleVariableValue calls below are evaluated with this rule as the context.
        oRule.SetMainProperties(76791, 0, 0, 0, 0, 0)
        ' True when the jamb width answer is exactly "6 5/8"", or when it is "Other (Jamb
        ' Extension Included)" with a "Custom" extension width whose overall width converts to
        ' exactly 6.625, or when the interior jamb extension is "Applied 4 Sides". The inner
        ' parentheses keep the three AndAlso tests together as one alternative.
        If (CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "6 5/8""") OrElse _
            ((CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "Other (Jamb Extension Included)") AndAlso _
                (CStr(CSRuleVariableValue(oRule, _
                        New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width"))) = "Custom") AndAlso _
            (CDbl(CSRuleVariableValue(oRule, _
                        New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) = 6.625)) OrElse _
            (CStr(CSRuleVariableValue(oRule, _
                        New RuleVariable("QV5_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Frame, "Frame", "Interior Jamb Extension Application Method"))) = "Applied 4 Sides") Then
            ' R76791 receives rc after the width amounts above, so its amounts stack on top of
            ' them. With rc starting at "0" and width 7 true, rc reaches 621 here and then 621 +
            ' 75 = 696.
            rc = GetWindowInstructionValue_Case1005_R76791(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 76443 is checked whether or not 76791 ran. SetMainProperties switches oRule's
        ' context from 76791 to 76443 before the footlock answer is read.
        oRule.SetMainProperties(76443, 0, 0, 0, 0, 0)
        If (CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.Answer, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Frame, "Hardware", "Footlock"))) = "Footlock") Then
            ' Only the exact answer "Footlock" leads to the casing and operating panel amounts.
            rc = GetWindowInstructionValue_Case1005_R76443(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' rc is a ByVal parameter, so reassigning it here does not reach the caller. The caller
        ' sees the new value only by storing what is returned.
        Return rc
    End Function

    ''' <summary>
    ''' Adds jamb-extension amounts for case 1005 using the same width conditions as R76429 but
    ''' smaller amounts. Widths 4–6 add 60, 7 adds 75, 8 adds 90, 9 or 10 add 120, and 12 adds 180.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1005_R76791(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, _
            ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNAIV1005, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        ' Set up property of type of Single for adding values
        Dim fSum As Single = 0
        Dim fValue As Single = 0

        ' When R76429 has already evaluated these conditions on the same winProps, the cached CF_
        ' values are read here and CustomCondition is not called again. Any width 5 or 6 skipped
        ' there by short-circuiting is evaluated now only if it is reached.
        If (winProps.CFNotSet_isCallFrameWidth4) Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim bResult As Boolean = winProps.CF_isCallFrameWidth4
        If (Not bResult) Then
            If (winProps.CFNotSet_isCallFrameWidth5) Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bResult = winProps.CF_isCallFrameWidth5
        End If
        If (Not bResult) Then
            If (winProps.CFNotSet_isCallFrameWidth6) Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bResult = winProps.CF_isCallFrameWidth6
        End If

        ' Same addition step as in R76429, logged under rule 76790. For example, rc "540" + 60
        ' gives the SingleToString text for 600.
        If (bResult) Then
            sResult = "60"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76790", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76790, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "60")
        End If

        If (winProps.CFNotSet_isCallFrameWidth7) Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bResult = winProps.CF_isCallFrameWidth7
        If (bResult) Then
            sResult = "75"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76792", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76792, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "75")
        End If

        If (winProps.CFNotSet_isCallFrameWidth8) Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        bResult = winProps.CF_isCallFrameWidth8
        If (bResult) Then
            sResult = "90"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76793", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76793, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "90")
        End If

        If (winProps.CFNotSet_isCallFrameWidth9) Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bResult = winProps.CF_isCallFrameWidth9
        ' Widths 9 and 10 share one amount here. If both are true, 120 is added once, whereas
        ' R76429 adds 720 and 780 separately for them.
        If (Not bResult) Then
            If (winProps.CFNotSet_isCallFrameWidth10) Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bResult = winProps.CF_isCallFrameWidth10
        End If
        If (bResult) Then
            sResult = "120"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76794", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76794, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "120")
        End If

        ' Width 12 adds 180 independently of the groups above.
        If (winProps.CFNotSet_isCallFrameWidth12) Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bResult = winProps.CF_isCallFrameWidth12
        If (bResult) Then
            sResult = "180"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76795", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76795, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "180")
        End If

        ' Returns the running value after every matching amount has been added.
        Return rc
    End Function

    ''' <summary>
    ''' Adds a casing or operating panel amount for case 1005 based on the base product type. The 20
    ''' block is logged under rule 76442 and the 40 block under rule 76444.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1005_R76443(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, _
            ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNAIV1005, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        ' Set up property of type of Single for adding values
        Dim fSum As Single = 0
        Dim fValue As Single = 0

        ' Unlike the 76791 and 76443 calls, this one passes 1005 as the third value of the rule's
        ' main properties.
        oRule.SetMainProperties(76442, 0, 1005, 0, 0, 0)
        ' Matches a head casing, or an operating panel whose exterior-view answer is anything
        ' other than "Left & Right Operating Panels". Because of AndAlso, the answer is read only
        ' when the base type is OperatingPanel.
        If (winProps.iBasePType = ProductTypes.HeadCasing) OrElse _
            ((winProps.iBasePType = ProductTypes.OperatingPanel) AndAlso (CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)"))) <> "Left & Right Operating Panels")) Then
            sResult = "20"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76442", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76442, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "20")
        End If

        ' Switches oRule to rule 76444 before the exterior-view answer is read a second time.
        oRule.SetMainProperties(76444, 0, 1005, 0, 0, 0)
        ' The answer test here is the opposite of the one in the 20 block. So, as long as the
        ' answer reads the same both times, an operating panel gets either 20 or 40 and never
        ' both, and an end casing gets 40.
        If (winProps.iBasePType = ProductTypes.EndCasing) OrElse _
            ((winProps.iBasePType = ProductTypes.OperatingPanel) AndAlso (CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)"))) = "Left & Right Operating Panels")) Then
            sResult = "40"
            If (FormatAsSingle(rc, fSum) = True) Then
                If (FormatAsSingle(sResult, fValue) = True) Then
                    fSum = fSum + fValue
                    rc = SingleToString(fSum)
                Else
                    rc = sResult
                End If
            ElseIf (CBool(rc.Length) = False) Then
                rc = String.Format(m_sError, "76444", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76444, _
                    rc, AssemblyID, InstructionID, -1, -1, _
                    BomHistoryActions.ADD, _
                    BomHistoryTargets.VALUE, "40")
        End If

        ' Returns rc with at most one of the casing amounts added by the blocks above.
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 1021. It builds a rule context from the window, its parent wrapping and
    ''' its grille app, creates the info wrappers that carry the condition cache, sets the default
    ''' value and then runs the gated rule chain.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1021(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sDefault As String = String.Empty
        ' gaProps and winProps are created once here and passed down the chain, so every nested
        ' method shares the same condition cache. In this code gaProps is only passed on and none
        ' of its members are read.
        Dim gaProps As New GrilleAppInfo_WNAIV1021(oGrilleApp)
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV1021(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' ... Default for Window ...
        bResult = True
        ' bResult is set to True just above, so the default always applies. rc starts as "0", and
        ' a SET_DEFAULT history entry is written under rule 76317, so the method returns "0"
        ' whenever none of the later rules change it.
        If (bResult) Then
            sDefault = "0"
            rc = sDefault
            AddHistoryLogEntryStandardValueRule(76317, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SET_DEFAULT, BomHistoryTargets.VALUE, "0")
        End If

        If (winProps.CFNotSet_AcI755Cpto) Then
            winProps.CF_AcI755Cpto = CustomCondition("AcI755Cpto", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI755Cpto = False
        End If
        ' The test is inverted: the rule chain runs only when the AcI755Cpto condition is false.
        bResult = Not (winProps.CF_AcI755Cpto)
        If (bResult) Then
            rc = GetWindowInstructionValue_Case1021_R76669(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Lets rule 76325 run only for a fixed list of assembly numbers, and then only if the named
    ''' custom condition tested for that assembly is false. Any other assembly number returns rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1021_R76669(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNAIV1021, _
        ByVal winProps As WindowInfo_WNAIV1021, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' bResult becomes true only when the assembly number matches and the condition for that
        ' branch is false. A branch that does not match leaves bResult false, so the next block
        ' tests the next assembly number.
        Dim bResult As Boolean = (AssemblyID = 135)
        If (bResult) Then
            If (winProps.CFNotSet_A135I755Cmts) Then
                winProps.CF_A135I755Cmts = CustomCondition("A135I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A135I755Cmts = False
            End If
            bResult = Not winProps.CF_A135I755Cmts
        End If
        ' Each later block runs only while bResult is false. For example, with AssemblyID 135 and
        ' A135I755Cmts true, bResult is false after the first block, every following ID test
        ' fails, and rule 76325 is skipped. With AssemblyID 182 and A182I755Cmts false, the sixth
        ' block sets bResult to true and all later blocks are skipped.
        If (Not bResult) Then
            bResult = (AssemblyID = 178)
            If (bResult) Then
                If (winProps.CFNotSet_A176I755Cmts) Then
                    winProps.CF_A176I755Cmts = CustomCondition("A176I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A176I755Cmts = False
                End If
                bResult = Not winProps.CF_A176I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 179)
            If (bResult) Then
                If (winProps.CFNotSet_A179I755Cmts) Then
                    winProps.CF_A179I755Cmts = CustomCondition("A179I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A179I755Cmts = False
                End If
                bResult = Not winProps.CF_A179I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 180)
            If (bResult) Then
                If (winProps.CFNotSet_A180I755Cmts) Then
                    winProps.CF_A180I755Cmts = CustomCondition("A180I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A180I755Cmts = False
                End If
                bResult = Not winProps.CF_A180I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 181)
            If (bResult) Then
                If (winProps.CFNotSet_A181I755Cmts) Then
                    winProps.CF_A181I755Cmts = CustomCondition("A181I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A181I755Cmts = False
                End If
                bResult = Not winProps.CF_A181I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 182)
            If (bResult) Then
                If (winProps.CFNotSet_A182I755Cmts) Then
                    winProps.CF_A182I755Cmts = CustomCondition("A182I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A182I755Cmts = False
                End If
                bResult = Not winProps.CF_A182I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 133)
            If (bResult) Then
                If (winProps.CFNotSet_A133I755Cmts) Then
                    winProps.CF_A133I755Cmts = CustomCondition("A133I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A133I755Cmts = False
                End If
                bResult = Not winProps.CF_A133I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 177)
            If (bResult) Then
                If (winProps.CFNotSet_A180I755Cmts) Then
                    winProps.CF_A180I755Cmts = CustomCondition("A180I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A180I755Cmts = False
                End If
                bResult = Not winProps.CF_A180I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 134)
            If (bResult) Then
                If (winProps.CFNotSet_A134I755Cmts) Then
                    winProps.CF_A134I755Cmts = CustomCondition("A134I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A134I755Cmts = False
                End If
                bResult = Not winProps.CF_A134I755Cmts
            End If
        End If
        If (Not bResult) Then
            bResult = (AssemblyID = 176)
            If (bResult) Then
                If (winProps.CFNotSet_A182I755Cmts) Then
                    winProps.CF_A182I755Cmts = CustomCondition("A182I755Cmts", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A182I755Cmts = False
                End If
                bResult = Not winProps.CF_A182I755Cmts
            End If
        End If
        ' Reached with bResult true only for an assembly number in the list whose condition was
        ' false.
        If (bResult) Then
            rc = GetWindowInstructionValue_Case1021_R76325(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs rule 76332 for case 1021 when the window's series matches. Otherwise it returns rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1021_R76325(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNAIV1021, _
        ByVal winProps As WindowInfo_WNAIV1021, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Sets oRule to rule 76332 before the garden door model answer is read.
        oRule.SetMainProperties(76332, 0, 0, 0, 0, 0)
        ' Series 4, 5, 6, 19, 21, 22, 23 and 24 always qualify. Series 2 qualifies only when the
        ' garden door model answer is "Prima", and because of AndAlso that answer is read only for
        ' series 2.
        If (winProps.iSeriesID = 5) OrElse _
         (winProps.iSeriesID = 4) OrElse _
         ((winProps.iSeriesID = 2) AndAlso (CStr(CSRuleVariableValue(oRule, _
                                        New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Frame, "Garden", "Door Model"))) = "Prima")) OrElse _
         (winProps.iSeriesID = 19) OrElse _
         (winProps.iSeriesID = 6) OrElse _
         (winProps.iSeriesID = 21) OrElse _
         (winProps.iSeriesID = 22) OrElse _
         (winProps.iSeriesID = 23) OrElse _
         (winProps.iSeriesID = 24) Then
            ' The value returned by rule 76332 replaces rc and is passed back up through R76669
            ' and Case1021.
            rc = GetWindowInstructionValue_Case1021_R76332(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns either the value from rule 76332 or the rc that was passed in.
        Return rc
    End Function

#End Region

End Class
