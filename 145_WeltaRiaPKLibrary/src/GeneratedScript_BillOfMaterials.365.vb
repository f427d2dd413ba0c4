' Works out bill-of-materials instruction values for a window, with one routine per instruction
' case, and returns each result as a string. Each case routine places the window, its parent
' wrapping and its grille in a BOMRule. It builds a case-specific WindowInfo object that holds
' series and product-type facts, seeds a starting value from a question or from another assembly's
' instruction, and then applies steps gated on series. Numeric steps parse the running string with
' FormatAsSingle, add or subtract a fixed amount and write the result back with SingleToString,
' and each applied step writes a history entry under its rule number. Longer rule chains are split
' into _R helper routines that take and return the running value and share the caller's BOMRule,
' WindowInfo and attributes objects.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Instruction Lookup Routines"

    ''' <summary>
    ''' Starts from the current assembly's "Slider Sash Height" instruction value and adds 1 when
    ''' the series is 1 or 18; for example 30 becomes 31 before SingleToString formats it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1117(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Stays empty until the lookup below assigns it, so every exit path returns whatever the
        ' lookup and the series steps leave here.
        Dim sReturnValue As String = String.Empty
        ' First, let's get the wrapping
        Dim oW As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrill As WeltaRia.AGrilleApp = Nothing
        ' The wrapping and grille are read from the window once and handed to the BOMRule so that
        ' rule-variable lookups can see all three objects.
        oWrap = oW.ParentWrapping
        oGrill = oW.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oW
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrill

        Dim sTempResult As String = String.Empty
        Dim fResult As Single = 0.0#
        Dim fValue As Single = 0.0#
        ' The case-specific window info supplies iSeriesID, which gates the add step below.
        Dim oWinProperties As New WindowInfo_WNAIV1117(oW)

        ' The attributes tie the lookup routines to this window and this assembly ID.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The lookup result replaces the empty start value outright, so the add steps below
            ' operate on the sash height as it comes back.
            sTempResult = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height")
            sReturnValue = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(86685, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Sash Height"})
        End If

        ' Series 1 and series 18 each get their own block, but only one can match, so at most 1 is
        ' added in total.
        If (oWinProperties.iSeriesID = 1) Then
            Dim sAddValue As String = "1"
            ' FormatAsSingle reports whether the string parsed. A non-numeric value is left as it
            ' is, and only an empty value is replaced by an error text.
            If FormatAsSingle(sReturnValue, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    sReturnValue = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    sReturnValue = sAddValue
                End If
            Else
                ' An empty value becomes m_sError formatted with this rule number and the verb,
                ' which keeps a failed lookup visible in the output.
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "87052", "add to")
                End If
            End If
            ' The history entry is written whether or not the addition succeeded, and it records
            ' the value as it stands after this step.
            AddHistoryLogEntryStandardValueRule(87052, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "1")
        End If
        ' Same add-1 step as for series 1, logged under its own rule number.
        If (oWinProperties.iSeriesID = 18) Then
            Dim sAddValue As String = "1"
            If FormatAsSingle(sReturnValue, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    sReturnValue = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    sReturnValue = sAddValue
                End If
            Else
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "87053", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(87053, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "1")
        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Starts from the current assembly's "Slider Sash Width", applies one of two series-specific
    ''' helper chains, and then adds 0.125 for every series.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1116(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        ' First, let's get the wrapping
        Dim oW As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrill As WeltaRia.AGrilleApp = Nothing
        oWrap = oW.ParentWrapping
        oGrill = oW.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oW
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrill

        Dim sTempResult As String = String.Empty
        Dim fResult As Single = 0.0#
        Dim fValue As Single = 0.0#
        ' Holds cached custom-condition results that the R86690 helper fills in and reuses.
        Dim oWinProperties As New WindowInfo_WNAIV1116(oW)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The width lookup is the seed that both helper chains and the final addition build
            ' on.
            sTempResult = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            sReturnValue = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(86686, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Sash Width"})
        End If

        ' The two series lists share no ID, so at most one helper runs. For example, series 2
        ' turns 36 into 36.125 here and then 36.25 after the final step.
        If (oWinProperties.iSeriesID = 2) OrElse (oWinProperties.iSeriesID = 19) _
            OrElse (oWinProperties.iSeriesID = 6) OrElse (oWinProperties.iSeriesID = 23) _
            OrElse (oWinProperties.iSeriesID = 24) Then
            sReturnValue = GetWindowInstructionValue_Case1116_R86691(AssemblyID, InstructionID, sReturnValue, oRule, oWinProperties, oAttributes)
        End If
        If (oWinProperties.iSeriesID = 5) OrElse (oWinProperties.iSeriesID = 4) _
            OrElse (oWinProperties.iSeriesID = 21) OrElse (oWinProperties.iSeriesID = 22) Then
            ' Series 5, 4, 21 and 22 take the longer chain, which can also subtract or add 0.75
            ' depending on custom conditions and the operating-panel answer.
            sReturnValue = GetWindowInstructionValue_Case1116_R86690(AssemblyID, InstructionID, sReturnValue, oRule, oWinProperties, oAttributes)
        End If
        ' Runs for every series, including ones in neither list, which then receive only this
        ' 0.125.
        If True Then
            Dim sAddValue As String = "0.125"
            If FormatAsSingle(sReturnValue, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    sReturnValue = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    sReturnValue = sAddValue
                End If
            Else
                ' A width that failed to parse but is not empty passes through unchanged, and only
                ' an empty one becomes the formatted error text.
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "86692", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86692, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.125")
        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Adds 0.125 to the running width and returns it. The rule, window info and attributes
    ''' parameters are accepted but not read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1116_R86691(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1116, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        Dim fResult As Single = 0.0#
        Dim fValue As Single = 0.0#
        If True Then
            Dim sAddValue As String = "0.125"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86688", "add to")
                End If
            End If
            ' Logged as an Add under rule 86688, even when rc ended up as an error text.
            AddHistoryLogEntryStandardValueRule(86688, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.125")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Adds 0.125 and then runs four gated steps that each move rc by 0.75. With a seed of 30 on
    ''' series 5, where both custom conditions hold, the operating panel is not centre-left, the
    ''' product type is not frame-only and the assembly is 132, rc goes 30.125, 30.875, 31.625,
    ''' 32.375, and the caller's final step makes 32.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1116_R86690(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1116, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        Dim fResult As Single = 0.0#
        Dim fValue As Single = 0.0#
        Dim bCondition As Boolean = False
        If True Then
            Dim sAddValue As String = "0.125"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86687", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86687, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.125")
        End If
        ' Sets rule 86694 on oRule before the CSRuleVariableValue lookups that receive oRule in
        ' the subtract condition below.
        oRule.SetMainProperties(86694, 0, 1116, 0, 0, 0)
        ' The subtract condition requires the single-panel product type, series 5, a negative
        ' DV1_CallWidthValue and a "Center Panel Operating Left" answer. AndAlso skips the
        ' question lookup once any earlier test fails.
        bCondition = (winProps.iPType = ProductTypes.SeriesPgPdSgl) AndAlso (winProps.iSeriesID = 5) AndAlso (winProps.DV1_CallWidthValue < 0) _
            AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UDDT, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Left")
        If bCondition Then
            ' Custom conditions are computed at most once per window-info object. The CFNotSet
            ' flag marks whether CF_AcI631Cmo still needs computing, and later blocks reuse the
            ' stored result.
            If (winProps.CFNotSet_AcI631Cmo = True) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' Repeats the same test for series 21, and it runs only when the series 5 branch did not
        ' already succeed.
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SeriesPgPdSgl) AndAlso (winProps.iSeriesID = 21) AndAlso (winProps.DV1_CallWidthValue < 0) _
                AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UDDT, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Left")
            If bCondition Then
                If (winProps.CFNotSet_AcI631Cmo = True) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' This is the only step that subtracts. For example, 30.125 becomes 29.375.
        If bCondition Then
            Dim sAddValue As String = "0.75"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult -= fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86694", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86694, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOMValue, "0.75")
        End If
        ' Starts the second add step: series 4 qualifies on AcI631Cmo alone.
        bCondition = (winProps.iSeriesID = 4)
        If bCondition Then
            If (winProps.CFNotSet_AcI631Cmo = True) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' Series 5 must pass both AcI1038CRen and AcI631Cmo. Evaluating AcI1038CRen first means
        ' AcI631Cmo is not computed when AcI1038CRen is false.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 5)
            If bCondition Then
                If (winProps.CFNotSet_AcI1038CRen = True) Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If (winProps.CFNotSet_AcI631Cmo = True) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' Series 22 qualifies on AcI631Cmo alone, like series 4.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 22)
            If bCondition Then
                If (winProps.CFNotSet_AcI631Cmo = True) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' Series 21 follows the same two-condition rule as series 5.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If (winProps.CFNotSet_AcI1038CRen = True) Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If (winProps.CFNotSet_AcI631Cmo = True) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' At most one series branch can be true, so this adds 0.75 only once.
        If bCondition Then
            Dim sAddValue As String = "0.75"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86693", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86693, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.75")
        End If
        ' The third add step applies to series 5 or 21 with any product type other than the
        ' frame-only one. It can stack with the previous step, giving +1.5 in total.
        bCondition = (winProps.iPType <> ProductTypes.FrameOnlySeriesPgPdSgl) AndAlso (winProps.iSeriesID = 5)
        If bCondition Then
            If (winProps.CFNotSet_AcI631Cmo = True) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' Evaluated only when the series 5 test failed. Both branches share the AcI631Cmo value
        ' cached above.
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.FrameOnlySeriesPgPdSgl) AndAlso (winProps.iSeriesID = 21)
            If bCondition Then
                If (winProps.CFNotSet_AcI631Cmo = True) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If bCondition Then
            Dim sAddValue As String = "0.75"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86689", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86689, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.75")
        End If
        ' Sets rule 86695 on oRule before the final condition's question lookups.
        oRule.SetMainProperties(86695, 0, 1116, 0, 0, 0)
        ' Applies only to assembly 132, and only when the operating-panel answer is neither
        ' centre-left nor centre-right. The same question is looked up twice, once for each
        ' comparison.
        bCondition = (AssemblyID = 132) _
            AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UDDT, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)"))) <> "Center Panel Operating Left") _
            AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UDDT, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)"))) <> "Center Panel Operating Right")
        If bCondition Then
            Dim sAddValue As String = "0.75"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sAddValue, fValue) = True Then
                    fResult += fValue
                    rc = SingleToString(fResult)
                Else
                    ' Whoa, we have an error in our value.
                    rc = sAddValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "86695", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(86695, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOMValue, "0.75")
        End If
        ' Returns the running value to GetWindowInstructionValue_Case1116, which still adds its
        ' own 0.125.
        Return rc
    End Function
    ''' <summary>
    ''' Maps the series to a one-letter code. Each series list is disjoint from the others, so at
    ''' most one assignment happens, and an unlisted series returns an empty string without logging
    ''' a history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1115(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        ' First, let's get the wrapping
        Dim oW As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrill As WeltaRia.AGrilleApp = Nothing
        oWrap = oW.ParentWrapping
        oGrill = oW.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oW
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrill

        Dim sTempResult As String = String.Empty
        Dim oWinProperties As New WindowInfo_WNAIV1115(oW)

        ' Each match logs a SetTo history entry under its own rule number, with the literal letter
        ' as the rule value.
        If (oWinProperties.iSeriesID = 1) Then
            sTempResult = "T"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(86680, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "T")
        End If
        If (oWinProperties.iSeriesID = 18) Then
            sTempResult = "L"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(86681, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "L")
        End If
        If (oWinProperties.iSeriesID = 2) OrElse (oWinProperties.iSeriesID = 6) _
            OrElse (oWinProperties.iSeriesID = 23) Then
            sTempResult = "B"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(86682, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "B")
        End If
        ' Series 19 and 24 are checked apart from 2, 6 and 23, even though both lists feed the
        ' same Case1116 helper.
        If (oWinProperties.iSeriesID = 19) OrElse (oWinProperties.iSeriesID = 24) Then
            sTempResult = "P"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(87019, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "P")
        End If
        If (oWinProperties.iSeriesID = 4) OrElse (oWinProperties.iSeriesID = 22) Then
            sTempResult = "R"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(86683, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "R")
        End If
        If (oWinProperties.iSeriesID = 5) OrElse (oWinProperties.iSeriesID = 21) Then
            sTempResult = "S"
            sReturnValue = sTempResult
            AddHistoryLogEntryStandardValueRule(86684, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "S")
        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Returns the window's "Group UPC" answer from the "Unit Type" section. For series 20 it calls
    ''' the R71716 helper, which reads the same question again.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case865(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        ' First, let's get the wrapping
        Dim oW As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrill As WeltaRia.AGrilleApp = Nothing
        oWrap = oW.ParentWrapping
        oGrill = oW.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oW
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrill

        Dim sTempResult As String = String.Empty
        Dim oWinProperties As New WindowInfo_WNAIV865(oW)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The string question value is taken as it is, with no numeric parsing, so an empty
            ' answer comes back as an empty result.
            sTempResult = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Group UPC")
            sReturnValue = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(70232, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Question String Value (Window)", New String() {"Unit Type", "Group UPC"})
        End If

        ' Only series 20 reaches the helper, which overwrites the seed with a fresh read and adds
        ' a second history entry under rule 71715.
        If (oWinProperties.iSeriesID = 20) Then
            sReturnValue = GetWindowInstructionValue_Case865_R71716(AssemblyID, InstructionID, sReturnValue, oRule, oWinProperties, oAttributes)
        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Ignores the incoming rc value and replaces it with the current "Group UPC" answer. The rule
    ''' and window-info parameters are accepted but not read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case865_R71716(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV865, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        If True Then
            sTempResult = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Group UPC")
            rc = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(71715, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Question String Value (Window)", New String() {"Unit Type", "Group UPC"})
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Returns a visible-transmittance figure, taken from the door panel or the sidelite panel
    ''' depending on product type.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case662(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        ' First, let's get the wrapping
        Dim oW As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrill As WeltaRia.AGrilleApp = Nothing
        oWrap = oW.ParentWrapping
        oGrill = oW.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oW
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrill

        Dim sTempResult As String = String.Empty
        Dim oWinProperties As New WindowInfo_WNAIV662(oW)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The two conditions complement each other on iPType, so exactly one lookup runs and the
        ' result is never left at its empty start value because of the branching.
        If (oWinProperties.iPType <> ProductTypes.FrameOnlySeriesPgPdDbl) Then
            sTempResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Door Panel", "Visible Transmittance")
            sReturnValue = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(55859, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Question Float Value (Window)", New String() {"Door Panel", "Visible Transmittance"})
        End If

        ' Only the double-panel frame-only product type reads the sidelite question, and its
        ' history entry is logged under rule 55861 instead of 55859.
        If (oWinProperties.iPType = ProductTypes.FrameOnlySeriesPgPdDbl) Then
            sTempResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Sidelite Panel", "Sidelite Visible Transmittance")
            sReturnValue = sTempResult
            AddHistoryLogEntryVirtualFunctionRule(55861, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetTo, BomHistoryTargets.BOMValue, "Get Question Float Value (Window)", New String() {"Sidelite Panel", "Sidelite Visible Transmittance"})
        End If
        Return sReturnValue
    End Function
#End Region
End Class
