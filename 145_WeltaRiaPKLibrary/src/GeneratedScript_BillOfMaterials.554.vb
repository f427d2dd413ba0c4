' Computes quantity-multiplier strings for window parts in a bill of materials, with one private
' function per case number that takes the source window, assembly ID and part ID. Every case
' function builds a fresh BOMRule from the window, its parent wrapping and its grille app, then
' starts from an empty result. It sets a fixed value, passes the partial result to rule helpers
' that may replace it, or does both. The helpers take rc by value and return the new string, so
' callers must assign the return value back to rc. Each arithmetic step parses the running string
' and a literal factor with FormatAsSingle, applies the operation, formats the result with
' SingleToString and records it in a history entry.
Imports WeltaRia.Shared.VBExt
Imports WeltaRia.ThirdParty


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case110(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Parent wrapping and grille app are read from the window once and attached to the rule
        ' object, which is then passed into whichever height helper runs.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim winProps As WindowInfo_WNPV110
        Dim oAttributes As BOMLookupRoutineAttributes
        ' rc starts empty and is returned empty only if neither height test below holds.
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        ' winProps supplies DV1_FrameHeightValue for the split below; oAttributes carries the
        ' window and assembly into the dimension lookup used by R90313.
        winProps = New WindowInfo_WNPV110(SourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The split is at 79.5: a frame height of 79.5 or less gets the fixed "1" from R90312, and
        ' anything above gets the proportional formula from R90313. The second test is a separate
        ' If rather than an Else, so it must stay the exact complement of this one, or both
        ' helpers could run and the second would overwrite the first.
        If winProps.DV1_FrameHeightValue <= 79.5 Then
            rc = GetWindowPartValue_Case110_R90312(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'Default
        If winProps.DV1_FrameHeightValue > 79.5 Then
            rc = GetWindowPartValue_Case110_R90313(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Assigning to the function name sets the return value, the same as Return rc.
        GetWindowPartValue_Case110 = rc
    End Function


    ''' <summary>
    ''' Ignores the incoming rc, rule, winProps and attributes, sets the multiplier to "1" and logs
    ''' it as a Value_Set on the multiplier quantity formula under rule 14173.
    ''' </summary>
    Private Function GetWindowPartValue_Case110_R90312(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV110, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty

        ' If True is a constant condition, so the body always runs.
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(14173, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns frame height divided by 79.375, multiplied by 1.1, without rounding. For example, a
    ''' frame height of 95.25 gives 95.25 / 79.375 = 1.2, then 1.2 × 1.1 = 1.32. The incoming rc is
    ''' overwritten by the dimension lookup, and every intermediate value is logged.
    ''' </summary>
    Private Function GetWindowPartValue_Case110_R90313(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV110, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        Dim dFld As Single = 0
        Dim dFac As Single = 0
        If True Then
            ' The dimension comes back as a string and is logged as-is under rule 90314 before any
            ' parsing, so an empty or non-numeric dimension shows up in the history.
            sResult = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(90314, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "Get Dimension Value (Window)", "Frame Height")
            sResult = "79.375"
            ' Going by its use here, FormatAsSingle reports whether the string parsed and places
            ' the number in its Single argument. A non-empty rc that does not parse is left
            ' unchanged and flows on; only an empty rc is replaced by the m_sError message built
            ' from the rule number and the operation name.
            If FormatAsSingle(rc, dFld) Then
                If FormatAsSingle(sResult, dFac) Then
                    dFld /= dFac
                    rc = SingleToString(dFld)
                Else
                    ' Reached only when the factor string fails to parse; the factor text then
                    ' becomes the result.
                    rc = sResult
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "90315", "divide by")
            End If
            ' This entry is logged after the branch, so the history records the quotient, the
            ' unparsed text or the error message, whichever rc now holds.
            AddHistoryLogEntryStandardValueRule(90315, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Divided_By, BomHistoryTargets.MultiplierQuantityFormula, "79.375")
            sResult = "1.1"
            ' The multiply step repeats the same pattern on the quotient. Any rc that is non-empty
            ' but does not parse, such as text passed along from the previous step, goes through
            ' untouched.
            If FormatAsSingle(rc, dFld) Then
                If FormatAsSingle(sResult, dFac) Then
                    dFld *= dFac
                    rc = SingleToString(dFld)
                Else
                    rc = sResult
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "90316", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(90316, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Multiplied_By, BomHistoryTargets.MultiplierQuantityFormula, "1.1")
        End If

        ' The caller assigns this back to its own rc, because the parameter was passed by value.
        Return rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case79(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window. AssemblyID and PartID only go into
        ' the history entry under rule 45336.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(45336, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        ' The returned value is always "1", because the constant branch above always runs.
        GetWindowPartValue_Case79 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case85(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Computes (frame height decreased by 4) / 12, then applies Round with a 0.25 step in the
        ' Up direction. For example, a frame height of 64 gives 60 / 12 = 5, which already lies on
        ' a 0.25 step; a frame height of 71 gives 67 / 12 ≈ 5.583 before Round is applied.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        Dim dFld As Single = 0
        Dim dFac As Single = 0
        ' The attributes object is needed here because DecreaseWindowDimensionValue reads the
        ' frame height through it.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The decrease amount is passed as the string "4". The string result is logged under
            ' rule 51632 together with the function label and both arguments, before any division.
            sResult = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "4")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(51632, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "Decrease Dimension Value (Window)", "Frame Height", "4")
            sResult = "12"
            ' If the decreased value does not parse, it passes through unchanged when non-empty,
            ' or is replaced by the m_sError text for rule 51633 when empty.
            If FormatAsSingle(rc, dFld) Then
                If FormatAsSingle(sResult, dFac) Then
                    dFld /= dFac
                    ' Rounding happens only on the successful divide path; error text and unparsed
                    ' text skip it.
                    dFld = Round(dFld, 0.25, RoundingDirections.Up)
                    rc = SingleToString(dFld)
                Else
                    rc = sResult
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "51633", "divide by")
            End If
            ' This entry records whatever rc holds after the division, so it can be the rounded
            ' quotient or the passed-through text.
            AddHistoryLogEntryStandardValueRule(51633, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Divided_By, BomHistoryTargets.MultiplierQuantityFormula, "12")
        End If
        GetWindowPartValue_Case85 = rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case87(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window; only the history entry, under rule
        ' 51516, differs from the other fixed cases.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(51516, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case87 = rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case88(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 53005.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(53005, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case88 = rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case89(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 48253.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(48253, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case89 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case94(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Starts from "1" (rule 14126). For assembly 80 or 125 whose transom frame material answer
        ' is "Welded PVC", it replaces that value with the frame-height formula from R82566; every
        ' other window keeps "1".
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim winProps As WindowInfo_WNPV94
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        ' winProps supplies the transom frame material answer for the question below; oAttributes
        ' is only used inside R82566.
        winProps = New WindowInfo_WNPV94(SourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(14126, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If

        ' The rule is given main property 82566 before CSRuleVariableValue receives it, so any use
        ' that call makes of the rule sees that number.
        oRule.SetMainProperties(82566, 0, 0, 0, 0, 0)
        ' AndAlso short-circuits, so only the branch whose AssemblyID matches reads the question,
        ' and the answer is read at most once per call. Both branches compare with "Welded PVC"
        ' using VB's = string comparison, so a different answer or a different assembly keeps the
        ' "1" set above.
        If (AssemblyID = 80 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.General, "Frame", "Transom Frame Material")) = "Welded PVC") OrElse (AssemblyID = 125 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.General, "Frame", "Transom Frame Material")) = "Welded PVC") Then
            rc = GetWindowPartValue_Case94_R82566(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' rc here is either the fixed "1" or the value returned by R82566.
        GetWindowPartValue_Case94 = rc
    End Function


    ''' <summary>
    ''' Returns frame height / 192 × 1.1, with Round applied at a 0.01 step in the Off direction.
    ''' For example, a frame height of 96 gives 96 / 192 = 0.5, then 0.5 × 1.1 = 0.55, which already
    ''' lies on a 0.01 step. The incoming "1" is discarded as soon as the dimension is read.
    ''' </summary>
    Private Function GetWindowPartValue_Case94_R82566(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV94, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        Dim dFld As Single = 0
        Dim dFac As Single = 0
        If True Then
            ' The dimension string is logged under rule 82565 before parsing, so an empty or
            ' non-numeric height is visible in the history.
            sResult = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(82565, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "Get Dimension Value (Window)", "Frame Height")
            sResult = "192"
            ' A non-empty height that does not parse passes through as text; an empty one becomes
            ' the m_sError message for rule 82567.
            If FormatAsSingle(rc, dFld) Then
                If FormatAsSingle(sResult, dFac) Then
                    ' The quotient is not rounded; rounding waits until after the multiply step.
                    dFld /= dFac
                    rc = SingleToString(dFld)
                Else
                    rc = sResult
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82567", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(82567, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Divided_By, BomHistoryTargets.MultiplierQuantityFormula, "192")
            sResult = "1.1"
            ' If the divide step left text or an error message, that value is non-empty, so it
            ' passes through this step without multiplication.
            If FormatAsSingle(rc, dFld) Then
                If FormatAsSingle(sResult, dFac) Then
                    dFld *= dFac
                    ' Only this step rounds. Rounding after multiplying keeps the 0.01 step on the
                    ' final value rather than on the intermediate quotient.
                    dFld = Round(dFld, 0.01, RoundingDirections.Off)
                    rc = SingleToString(dFld)
                Else
                    rc = sResult
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82568", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(82568, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Multiplied_By, BomHistoryTargets.MultiplierQuantityFormula, "1.1")
        End If

        Return rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case65(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 14169.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(14169, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case65 = rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case66(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 50328.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50328, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case66 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case68(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 51507.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(51507, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case68 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case71(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 32722.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(32722, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case71 = rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case75(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 50316.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50316, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case75 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case76(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Sets "1" under rule 50315, then for series 1 or 18 calls R70755, which can only write
        ' "1" again and add a history entry; every other series returns after the first step.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim winProps As WindowInfo_WNPV76
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        ' winProps is created on each call, so the custom-condition results cached in it live only
        ' for this evaluation.
        winProps = New WindowInfo_WNPV76(SourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50315, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        ' The series test is done here, before the helper, so the glazing question and the custom
        ' conditions are only evaluated for series 1 or 18.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowPartValue_Case76_R70755(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        GetWindowPartValue_Case76 = rc
    End Function

    ''' <summary>
    ''' Tests the glazing-method answer against four accepted answers, each paired with an
    ''' assembly-name condition. "Thermo Exterior Single Interior" and "Interior Set Only, Single"
    ''' need the interior-row condition, "Exterior Set Only, Single" needs the exterior-row
    ''' condition, and "Single Exterior &amp; Interior" passes with either. The pairings are tried
    ''' in order, and the first one that holds ends the search.
    ''' </summary>
    Private Function GetWindowPartValue_Case76_R70755(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV76, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        ' The rule is given number 70754 and the value 76 before any question is read through it;
        ' 70754 is also the number on the history entry written at the end.
        oRule.SetMainProperties(70754, 0, 0, 76, 0, 0)
        ' bCondition first holds whether the answer matched and is then narrowed by the custom
        ' condition. A matching answer with a false custom condition leaves it False, so the
        ' following pairings are still tried.
        Dim bCondition As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
        If bCondition Then
            ' The CFNotSet flag caches the custom condition: CustomCondition runs the first time
            ' the result is needed on this winProps, and later checks reuse the stored CF value
            ' instead of calling it again.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not bCondition Then
            ' This answer is tested twice, here against the exterior row and again further down
            ' against the interior row, which is why it passes when either condition holds.
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
            If bCondition Then
                ' If an earlier check already computed the exterior-row condition, its cached
                ' value is reused here without another CustomCondition call.
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            ' The exterior-row check for the same answer failed just above, so this second test
            ' gives "Single Exterior & Interior" its interior-row alternative.
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            ' This is the last pairing; if it fails, bCondition stays False and rc is returned as
            ' received.
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Interior Set Only, Single"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' rc already holds "1" from the caller, so on success the value stays the same and a
        ' history entry is added under rule 70754. On failure rc is returned untouched and no
        ' entry is written.
        If bCondition Then
            'standard value names will be translated to
            'their corresponding values
            sResult = "1"
            rc = sResult
            AddHistoryLogEntryStandardValueRule(70754, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        Return rc
    End Function

    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case54(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 14160.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(14160, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case54 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case56(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "2" for every window, logged under rule 50318; it is the
        ' only fixed case here that does not return "1".
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "2"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50318, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "2")
        End If
        GetWindowPartValue_Case56 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case57(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 50320.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50320, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case57 = rc
    End Function


    'Function Return Type:	String
    'Function Parameters:	SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer
    Private Function GetWindowPartValue_Case58(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Returns a fixed multiplier of "1" for every window, logged under rule 50327.
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule = Nothing
        Dim rc As String = String.Empty
        oParentWrapping = SourceWindow.ParentWrapping
        oGrilleApp = SourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sResult As String = String.Empty
        If True Then
            sResult = "1"
            'standard value names will be translated to
            'their corresponding values
            rc = sResult
            AddHistoryLogEntryStandardValueRule(50327, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Set, BomHistoryTargets.MultiplierQuantityFormula, "1")
        End If
        GetWindowPartValue_Case58 = rc
    End Function

End Class
