' Supplies the part quantity strings for a set of window bill-of-materials cases. Each routine
' takes a window, an assembly ID and a part ID, and most simply return "1". Cases 203 and 210 take
' the frame width or height for assemblies 79/124 or 80/125 and scale it. Case 205 returns "1"
' unless the frame-material and jamb-width answers match, and then delegates to a helper that
' divides a jamb-extension question value by 48. Every step that sets or changes the running value
' also writes a history entry with its rule number, the interim value and the operand, so the log
' follows the calculation step by step.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

#Region "GeneratedCode"

#Region "Window Information Helper Classes"

#Region "Window Class Definitions"


#End Region

#End Region

#Region "Part Value Routines"

#Region "Window Part Value Routines"

    ''' <summary>
    ''' Gives quantity "1" for any window or assembly; only rule number 32834 in the history entry
    ''' sets this case apart from the other fixed-value cases.
    ''' </summary>
    Private Function GetWindowPartValue_Case243(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Starts empty; the unconditional block below replaces it before the return, so callers
        ' never receive this empty value.
        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' Reading ParentWrapping dereferences the window, so passing Nothing for SourceWindow
        ' throws NullReferenceException before any value or history entry is produced. The same
        ' holds for every routine here.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        ' The rule object bundles window, wrapping and grille app; Case205 shows how such an
        ' object is passed to CSRuleVariableValue for question lookups.
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            ' The history entry is written after sRetVal is set, so it records the resulting
            ' value. The final "1" repeats the operand as text and must be kept in step with rc if
            ' the constant changes. The two -1 arguments are the same in every history call in
            ' this document.
            AddHistoryLogEntryStandardValueRule(32834, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 32832; built the same way as Case243.
    ''' </summary>
    Private Function GetWindowPartValue_Case244(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            ' Only the rule number differs from the neighbouring fixed-value cases, so the history
            ' identifies which case ran.
            AddHistoryLogEntryStandardValueRule(32832, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48258.
    ''' </summary>
    Private Function GetWindowPartValue_Case249(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            ' The operand text "1" matches rc; both must change together to keep the log truthful.
            AddHistoryLogEntryStandardValueRule(48258, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48259.
    ''' </summary>
    Private Function GetWindowPartValue_Case250(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(48259, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48260.
    ''' </summary>
    Private Function GetWindowPartValue_Case251(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(48260, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 53043.
    ''' </summary>
    Private Function GetWindowPartValue_Case214(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(53043, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48261.
    ''' </summary>
    Private Function GetWindowPartValue_Case215(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(48261, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 49484.
    ''' </summary>
    Private Function GetWindowPartValue_Case216(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(49484, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 49658.
    ''' </summary>
    Private Function GetWindowPartValue_Case217(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(49658, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 51509.
    ''' </summary>
    Private Function GetWindowPartValue_Case236(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(51509, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 51506.
    ''' </summary>
    Private Function GetWindowPartValue_Case237(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(51506, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Derives a count from a frame dimension: start at 1, replace it with frame width for
    ''' assemblies 79/124 or with frame height for 80/125, subtract 1, then divide by 12 and round
    ''' with a step of 0.01 in the Up direction.
    ''' </summary>
    Private Function GetWindowPartValue_Case203(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        ' Scratch numbers for the parsed running value (nVal1) and the parsed operand (nVal2) in
        ' the arithmetic steps.
        Dim nVal1 As Single = 0, nVal2 As Single = 0

#Region "Business Rules"

        ' Carries the window and assembly into the dimension lookups below.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then

            rc = "1"

            sRetVal = rc

            ' This default of "1" survives only when the assembly is none of 79, 80, 124 or 125.
            AddHistoryLogEntryStandardValueRule(51510, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        ' The two assembly pairs do not overlap, so at most one dimension lookup overrides the
        ' default.
        If (AssemblyID = 79 OrElse AssemblyID = 124) Then

            rc = GetWindowDimensionValue(oAttributes, "Frame Width")

            sRetVal = rc

            ' Logged as a virtual-function step naming the lookup and its argument, so the history
            ' shows which dimension supplied the value.
            Me.AddHistoryLogEntryVirtualFunctionRule(82581, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "Get Dimension Value (Window)", "Frame Width")

        End If

        If (AssemblyID = 80 OrElse AssemblyID = 125) Then

            rc = GetWindowDimensionValue(oAttributes, "Frame Height")

            sRetVal = rc

            Me.AddHistoryLogEntryVirtualFunctionRule(82582, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "Get Dimension Value (Window)", "Frame Height")

        End If
        ' Worked example: frame width "50" gives 50 - 1 = 49, then 49 / 12 = 4.0833, rounded up to
        ' 4.09. For an unlisted assembly, "1" gives 0, then 0 / 12 = 0.
        If (True) Then

            rc = "1"

            ' If the running value does not parse as a Single, the arithmetic is skipped. A
            ' non-empty value is passed through unchanged, and an empty one is replaced by the
            ' m_sError message.
            If FormatAsSingle(sRetVal, nVal1) Then

                If FormatAsSingle(rc, nVal2) Then

                    nVal1 = (nVal1 - nVal2)

                    sRetVal = SingleToString(nVal1)

                Else

                    ' rc holds a numeric literal, so this branch is reached only if that constant
                    ' is edited to something unparsable.
                    sRetVal = rc

                End If

            ElseIf sRetVal.Length = 0 Then

                ' The error text is built from m_sError with the rule number and the verb, so a
                ' missing dimension is reported in the result itself instead of raising an error.
                sRetVal = String.Format(m_sError, "82583", "subtract from")

            End If

            ' Logged with the Subtract action and operand "1" after the result is stored, so this
            ' entry records the value after subtraction.
            AddHistoryLogEntryStandardValueRule(82583, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.Subtotal, "1")

            ' rc is reused for the divisor; the division step below reads sRetVal, not rc, as its
            ' input.
            rc = "12"

            If FormatAsSingle(sRetVal, nVal1) Then

                If FormatAsSingle(rc, nVal2) Then

                    ' nVal2 comes from the literal "12", so it is never zero here.
                    nVal1 = (nVal1 / nVal2)

                    ' Rounding upward means any fractional remainder increases the value: 49 / 12
                    ' = 4.0833 becomes 4.09, not 4.08.
                    nVal1 = Round(nVal1, 0.01F, RoundingDirections.Up)

                    sRetVal = SingleToString(nVal1)

                Else

                    sRetVal = rc

                End If

            ElseIf sRetVal.Length = 0 Then

                ' Reached when the subtraction step already produced an empty string. The
                ' subtraction step returns m_sError text for empty input, so in practice this
                ' triggers only if that formatting returns empty.
                sRetVal = String.Format(m_sError, "82584", "divide by")

            End If

            AddHistoryLogEntryStandardValueRule(82584, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Subtotal, "12")

        End If

        ' Returns either the rounded number text or the unchanged non-numeric or error text.
        Return sRetVal

#End Region

    End Function

    ''' <summary>
    ''' Returns "1" unless the assembly and the window's frame answers match one of the listed
    ''' combinations; in that case the jamb-extension helper computes the value.
    ''' </summary>
    Private Function GetWindowPartValue_Case205(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        ' Supplies the window's current question answers, which are passed to each RuleVariable
        ' below.
        Dim winProps As New WindowInfo_WNPV205(oWindow)


        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(53004, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        ' Tags the rule object with 82570, the same number as the helper it guards, before the
        ' condition evaluates any rule variables through it.
        oRule.SetMainProperties(82570, 0, 0, 0, 0, 0)

        ' Assemblies 79, 80 and 125 require both Transom Frame Material "Welded PVC" and Jamb
        ' Width "Other (Jamb Extension Included)"; 124 requires only "Welded PVC". AndAlso and
        ' OrElse short-circuit, so answers are looked up only for a matching assembly, and the
        ' comparisons are exact string matches.
        If (AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") OrElse (AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC") OrElse (AssemblyID = 80 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") OrElse (AssemblyID = 125 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then

            ' sRetVal ("1") is passed in as rc, but the helper overwrites it with the question
            ' value before using it.
            sRetVal = GetWindowPartValue_Case205_R82570(AssemblyID, PartID, sRetVal, oRule, winProps, oAttributes)

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Reads the window's "Custom Interior Jamb Extension Width" float answer and divides it by 48,
    ''' rounding with a step of 0.001 in the Up direction. It returns the result, or the raw or
    ''' error text if the answer does not parse.
    ''' </summary>
    Private Function GetWindowPartValue_Case205_R82570(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV205, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty

        Dim nVal1 As Single = 0, nVal2 As Single = 0

#Region "Business Rules"

        If (True) Then

            ' sValue first holds the question answer and is reused below for the divisor text.
            sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Interior Jamb Extension Width")

            rc = sValue

            ' Logged before the division, so the history shows the raw answer as its own step.
            Me.AddHistoryLogEntryVirtualFunctionRule(82569, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "Get Question Float Value (Window)", "Frame", "Custom Interior Jamb Extension Width")

            ' From here sValue is the divisor text; rc carries the running value.
            sValue = "48"

            If FormatAsSingle(rc, nVal1) Then

                If FormatAsSingle(sValue, nVal2) Then

                    nVal1 = (nVal1 / nVal2)

                    ' Worked example: answer 7 gives 7 / 48 = 0.14583, rounded up to 0.146. Answer
                    ' 6 gives exactly 0.125 and stays unchanged.
                    nVal1 = Round(nVal1, 0.001F, RoundingDirections.Up)

                    rc = SingleToString(nVal1)

                Else

                    ' Reached only if the literal "48" is edited to something that does not parse.
                    rc = sValue

                End If

            ElseIf rc.Length = 0 Then

                ' An empty answer becomes an error message tagged with rule 82571 instead of a
                ' number; a non-empty unparsable answer is returned as it is.
                rc = String.Format(m_sError, "82571", "divide by")

            End If

            ' Operand text "48" must match sValue above for the history to reflect the actual
            ' divisor.
            AddHistoryLogEntryStandardValueRule(82571, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Subtotal, "48")

        End If

        Return rc

#End Region

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 51518.
    ''' </summary>
    Private Function GetWindowPartValue_Case207(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(51518, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Like Case203 but without the subtraction: frame width (79/124) or height (80/125) divided by
    ''' 12, rounded with a step of 0.01 in the Up direction; other assemblies divide the default 1.
    ''' </summary>
    Private Function GetWindowPartValue_Case210(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        Dim nVal1 As Single = 0, nVal2 As Single = 0

#Region "Business Rules"

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(48252, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        ' Assembly pairs match Case203, so both cases read the same dimension for a given
        ' assembly.
        If (AssemblyID = 79 OrElse AssemblyID = 124) Then

            rc = GetWindowDimensionValue(oAttributes, "Frame Width")

            sRetVal = rc

            Me.AddHistoryLogEntryVirtualFunctionRule(82578, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "Get Dimension Value (Window)", "Frame Width")

        End If

        If (AssemblyID = 80 OrElse AssemblyID = 125) Then

            rc = GetWindowDimensionValue(oAttributes, "Frame Height")

            sRetVal = rc

            Me.AddHistoryLogEntryVirtualFunctionRule(82579, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "Get Dimension Value (Window)", "Frame Height")

        End If
        ' Worked example: width "50" gives 50 / 12 = 4.1667, rounded up to 4.17. An unlisted
        ' assembly gives 1 / 12 = 0.0833, rounded up to 0.09.
        If (True) Then

            rc = "12"

            ' Only numeric input is divided; non-numeric text passes through and empty text
            ' becomes the m_sError message for rule 82580.
            If FormatAsSingle(sRetVal, nVal1) Then

                If FormatAsSingle(rc, nVal2) Then

                    nVal1 = (nVal1 / nVal2)

                    nVal1 = Round(nVal1, 0.01F, RoundingDirections.Up)

                    sRetVal = SingleToString(nVal1)

                Else

                    sRetVal = rc

                End If

            ElseIf sRetVal.Length = 0 Then

                sRetVal = String.Format(m_sError, "82580", "divide by")

            End If

            ' Logged with the Divide action after rounding, so the entry shows the final rounded
            ' value.
            AddHistoryLogEntryStandardValueRule(82580, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Subtotal, "12")

        End If

        Return sRetVal

#End Region

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48708.
    ''' </summary>
    Private Function GetWindowPartValue_Case188(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(48708, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 14168.
    ''' </summary>
    Private Function GetWindowPartValue_Case192(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(14168, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 14164.
    ''' </summary>
    Private Function GetWindowPartValue_Case193(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            AddHistoryLogEntryStandardValueRule(14164, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

    ''' <summary>
    ''' Fixed quantity "1", logged under rule 48706.
    ''' </summary>
    Private Function GetWindowPartValue_Case194(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sRetVal As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp


        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rc As String = String.Empty

        If (True) Then

            rc = "1"

            sRetVal = rc

            ' As in the other fixed-value cases, the result does not depend on the window,
            ' wrapping, grille app or assembly; only the logged rule number differs.
            AddHistoryLogEntryStandardValueRule(48706, sRetVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Subtotal, "1")

        End If

        Return sRetVal

    End Function

#End Region

#End Region

#End Region

End Class
