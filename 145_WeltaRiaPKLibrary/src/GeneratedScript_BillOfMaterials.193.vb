' Computes several window-assembly bill-of-materials instruction values, each returned as a string
' built step by step in a running result `rc`. The inputs are grille lookups through
' `CustomBOMValue`, values of other instructions in the current assembly, rule-question answers
' and literal constants. After every load, concatenation or arithmetic step, an
' `AddHistoryLogEntry…` call records the rule number and the value of `rc` at that moment, so the
' history holds each intermediate state. Case 1044 passes `rc` by value through a chain of rule
' helpers chosen by `winProps.iGPI` and `gaProps.iGAI`, and each helper returns the updated
' string. Conditions are tested in order without `ElseIf`, so a later matching rule overwrites the
' value an earlier one left.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Values"

#Region "Case 255"
    ' CASE 255 - WINDOW ASSEMBLY - GRILLE APPLICATION
    Private Function GetWindowInstructionValue_Case255_R85176(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNAIV255, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim bDone As Boolean = False

        ' The guard is set to `True` unconditionally, so this block always runs whatever
        ' `winProps` or the incoming `rc` hold.
        bDone = True
        If (bDone) Then

            ' Load '+ Grill..'
            sValue = CustomBOMValue("GetGrillHorizontalBars", New CustomBOMValueParam(oAttributes))
            ' Loading assigns rather than appends, so whatever `rc` the caller passed in is
            ' discarded here.
            rc = sValue
            ' Every step logs the whole running `rc` under its own rule number, so the history
            ' shows the string growing piece by piece.
            AddHistoryLogEntryCustomFunctionRule(48213, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "GetGrillHorizontalBars")

            ' Concat
            sValue = " & "
            ' Literal separators are appended even when a neighbouring lookup returns an empty
            ' string, so labels can appear with nothing between them.
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(48229, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " & ")

            ' Concat
            sValue = CustomBOMValue("GetGrillVerticalBars", New CustomBOMValueParam(oAttributes))
            ' With horizontal `"3"` and vertical `"2"`, `rc` goes from `"3"` to `"3 & "` to `"3 &
            ' 2"` over these three steps.
            rc = rc & sValue
            AddHistoryLogEntryCustomFunctionRule(48230, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "GetGrillVerticalBars")

            ' Concat
            sValue = " / Supp. H : "
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(48236, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " / Supp. H : ")

            ' Concat
            sValue = CustomBOMValue("GetGrillSupportHigh", New CustomBOMValueParam(oAttributes))
            ' Height support is appended after the `" / Supp. H : "` label and width support after
            ' `" Supp. W : "`, so the order of these blocks fixes the layout of the label.
            rc = rc & sValue
            AddHistoryLogEntryCustomFunctionRule(48233, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "GetGrillSupportHigh")

            ' Concat
            sValue = " Supp. W : "
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(48234, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " Supp. W : ")

            ' Concat
            sValue = CustomBOMValue("GetGrillSupportWide", New CustomBOMValueParam(oAttributes))
            rc = rc & sValue
            AddHistoryLogEntryCustomFunctionRule(48235, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "GetGrillSupportWide")

            ' Concat
            sValue = " / Space L : "
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(48237, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " / Space L : ")

            ' Concat
            sValue = CustomBOMValue("GetGrillVDLO", New CustomBOMValueParam(oAttributes))
            ' The `" / Space L : "` label is followed by the `GetGrillVDLO` value and `" Space H :
            ' "` by `GetGrillHDLO`; the pairing depends on the order of these blocks.
            rc = rc & sValue
            AddHistoryLogEntryCustomFunctionRule(48240, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "GetGrillVDLO")

            ' Concat
            sValue = " Space H : "
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(48238, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " Space H : ")

            ' Concat
            sValue = CustomBOMValue("GetGrillHDLO", New CustomBOMValueParam(oAttributes))
            rc = rc & sValue
            AddHistoryLogEntryCustomFunctionRule(48239, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "GetGrillHDLO")

        End If

        ' Returns the full composite label, for example `"3 & 2 / Supp. H : a Supp. W : b / Space
        ' L : c Space H : d"` with each lookup's text in place.
        Return rc
    End Function
#End Region

#Region "Case 870"
    ' CASE 870 - WINDOW ASSEMBLY - HORIZONTAL SQUARES
    Private Function GetWindowInstructionValue_Case870(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleapp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleapp
        Dim sExpectedValue As String = String.Empty
        ' The lookup attributes bind later instruction lookups to this window and assembly, so
        ' "Current Assembly" refers to `AssemblyID`.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load option
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Horizontal Squares")
            ' `rc` starts empty, so this first concatenation has the same effect as a load,
            ' although the history records it as `Concatenate`.
            rc = rc & sValue
            AddHistoryLogEntryVirtualFunctionRule(70258, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Horizontal Squares")

            ' Concat
            sValue = "x"
            ' With horizontal squares `"3"` and vertical squares `"2"`, the final value is
            ' `"3x2"`; an empty lookup gives something like `"x2"`.
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(70260, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "x")

            ' Concat
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Vertical Squares")
            rc = rc & sValue
            AddHistoryLogEntryVirtualFunctionRule(70261, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Vertical Squares")

        End If

        Return rc
    End Function
#End Region

#Region "Case 1124"
    ' CASE 1124 - WINDOW ASSEMBLY - SPACER BARS
    Private Function GetWindowInstructionValue_Case1124(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleapp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleapp
        Dim sExpectedValue As String = String.Empty
        ' Wraps the grille application so the spacer-bar question answer can be read as a rule
        ' variable.
        Dim gaProps As New GrilleAppInfo_WNAIV1124(oGrilleapp)
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load Standard Value
            sValue = "NOTSDL"
            ' The default when the spacer-bar question is answered neither `"No"` nor `"Yes"`,
            ' including an empty answer.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88250, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "NOTSDL")

        End If

        ' Stamps the rule object with rule number 88251 and case 1124 before the question is
        ' evaluated, so the lookup is tied to that rule.
        oRule.SetMainProperties(88251, 0, 1124, 0, 0, 0)
        ' Only an answer that equals `"No"` as a string replaces the default.
        bDone = CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "No"
        If (bDone) Then

            ' Load Standard Value
            sValue = "NO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88251, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "NO")

        End If

        ' The rule object is stamped again, with 88252, because the same object is reused for the
        ' second test.
        oRule.SetMainProperties(88252, 0, 1124, 0, 0, 0)
        ' Tested on its own rather than as an `ElseIf`. One answer cannot equal both `"No"` and
        ' `"Yes"`, so at most one of these overrides changes the default.
        bDone = CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "Yes"
        If (bDone) Then

            ' Load Standard Value
            sValue = "YES"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88252, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "YES")

        End If

        ' The result is one of `"NOTSDL"`, `"NO"` or `"YES"`.
        Return rc
    End Function
#End Region

#Region "Case 1044"
    ' CASE 1044 - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleapp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleapp
        Dim sExpectedValue As String = String.Empty
        Dim sMultiplyBy As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        ' Both info wrappers expose numeric codes: `iGAI` from the grille application and `iGPI`
        ' from the window. These codes choose which helper rules run.
        Dim gaProps As New GrilleAppInfo_WNAIV1044(oGrilleapp)
        Dim winProps As New WindowInfo_WNAIV1044(oWin)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bDone As Boolean = False

        ' `iGPI` holds one value, so at most one of the three helper calls below runs. Any other
        ' code leaves `rc` empty at this point.
        bDone = winProps.iGPI = 1
        If (bDone) Then
            rc = GetWindowInstructionValue_Case1044_R79871(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Code 5 runs the helper that only loads the wide grille count.
        bDone = winProps.iGPI = 5
        If (bDone) Then
            rc = GetWindowInstructionValue_Case1044_R79877(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Code 2 runs the helper that loads a fixed 14 or 10 and may subtract 2.
        bDone = winProps.iGPI = 2
        If (bDone) Then
            rc = GetWindowInstructionValue_Case1044_R79885(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The doubling applies after whichever helper ran. For `iGAI` 6 or 7, an R79885 result of
        ' `"14"` becomes 28.
        bDone = (gaProps.iGAI = 6) OrElse (gaProps.iGAI = 7)
        If (bDone) Then

            ' Multiply By
            sMultiplyBy = "2"
            ' The arithmetic pattern used across these functions: if `rc` parses as a `Single`, it
            ' combines with the operand when that also parses. If the operand does not parse, the
            ' operand text replaces `rc`.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sMultiplyBy, n2)) Then
                    n1 = n1 * n2
                    rc = SingleToString(n1)
                Else
                    rc = sMultiplyBy
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79889", "multiply by")
            End If
            ' The history entry is written whichever branch ran, so an error text or unchanged
            ' value is logged as the multiply result.
            AddHistoryLogEntryStandardValueRule(79889, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.Value, "2")

        End If

        Return rc
    End Function
#End Region

#Region "Case 1044 Rule"
    ' CASE 1044 Rule - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044_R79871(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV1044, winProps As WindowInfo_WNAIV1044, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim sAddTo As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim bDone As Boolean = False

        ' Codes 2, 3, 6 and 7 use the wide-based formula in R79878. Codes 1 and 4 below use the
        ' additive formula in R79880.
        bDone = (gaProps.iGAI = 2) OrElse (gaProps.iGAI = 3) OrElse (gaProps.iGAI = 6) OrElse (gaProps.iGAI = 7)
        If (bDone) Then
            rc = GetWindowInstructionValue_Case1044_R79878(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The two code groups do not overlap, so at most one helper runs. An `iGAI` outside both
        ' groups returns `rc` as received.
        bDone = (gaProps.iGAI = 1) OrElse (gaProps.iGAI = 4)
        If (bDone) Then
            rc = GetWindowInstructionValue_Case1044_R79880(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function
#End Region

#Region "Case 1044 Rule R79878"
    ' CASE 1044 Rule - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044_R79878(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV1044, winProps As WindowInfo_WNAIV1044, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim sAddTo As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load '# Grill Wide'
            sValue = CustomBOMValue("GetGrillNumberWideValue", New CustomBOMValueParam(oAttributes))
            ' The wide grille count replaces the incoming `rc`. The steps below compute ((W − 1) ×
            ' H + H) − 1, which equals W × H − 1.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(79870, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "GetGrillNumberWideValue")

            ' Subtract
            sValue = "1"
            ' The subtract step: with W = `"3"`, `rc` becomes 2. A non-numeric count stays as
            ' text, and an empty count gives the `m_sError` message for rule 79872.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79872", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(79872, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

            ' Multiply By
            sValue = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(oAttributes))
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 * n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79873", "multiply by")
            End If
            AddHistoryLogEntryCustomFunctionRule(79873, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.Value, "GetGrillNumberHighValue")

            ' Add To
            sValue = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(oAttributes))
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 + n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79874", "add to")
            End If
            AddHistoryLogEntryCustomFunctionRule(79874, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "GetGrillNumberHighValue")

            ' Subtract
            sValue = "1"
            ' The final subtraction gives 6 → 5 for W = 3 and H = 2, that is W × H − 1.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79875", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(79875, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

        End If

        ' If any lookup returned non-numeric text, that text replaces `rc` and the remaining steps
        ' skip the arithmetic. Later operands that do parse leave the text unchanged.
        Return rc
    End Function
#End Region

#Region "Case 1044 Rule R79880"
    ' CASE 1044 Rule - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044_R79880(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV1044, winProps As WindowInfo_WNAIV1044, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim sAddTo As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load '# Grill High'
            sValue = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(oAttributes))
            ' The additive formula starts from the high count H and computes (H − 1) + W − 1,
            ' which equals H + W − 2.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(79879, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "GetGrillNumberHighValue")

            ' Subtract
            sValue = "1"
            ' With H = 2, the value becomes 1. An empty high count gives the `m_sError` message
            ' for rule 79881.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79881", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(79881, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

            ' Add To
            sValue = CustomBOMValue("GetGrillNumberWideValue", New CustomBOMValueParam(oAttributes))
            ' Adding the wide count W = 3 gives 1 → 4 in the example.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 + n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79882", "add to")
            End If
            AddHistoryLogEntryCustomFunctionRule(79882, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "GetGrillNumberWideValue")

            ' Subtract
            sValue = "1"
            ' The final subtraction gives 4 → 3, matching H + W − 2 for H = 2 and W = 3.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79883", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(79883, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

        End If

        Return rc
    End Function
#End Region

#Region "Case 1044 Rule R79877"
    ' CASE 1044 Rule - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044_R79877(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV1044, winProps As WindowInfo_WNAIV1044, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim sAddTo As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load '# Grill Wide'
            sValue = CustomBOMValue("GetGrillNumberWideValue", New CustomBOMValueParam(oAttributes))
            ' Loading replaces the incoming `rc` with the wide grille count as returned, with no
            ' arithmetic applied.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(79876, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "GetGrillNumberWideValue")

        End If

        Return rc
    End Function
#End Region

#Region "Case 1044 Rule R79885"
    ' CASE 1044 Rule - WINDOW ASSEMBLY - HORIZONTAL PROFILE
    Private Function GetWindowInstructionValue_Case1044_R79885(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV1044, winProps As WindowInfo_WNAIV1044, oAttributes As BOMLookupRoutineAttributes) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim sAddTo As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim bDone As Boolean = False

        ' Codes 2, 3, 6 and 7 start from 14, and codes 1 and 4 start from 10. Any other code keeps
        ' the incoming `rc`, which is empty when called from Case 1044.
        bDone = (gaProps.iGAI = 2) OrElse (gaProps.iGAI = 3) OrElse (gaProps.iGAI = 6) OrElse (gaProps.iGAI = 7)
        If (bDone) Then

            ' Load Integer Value
            sValue = "14"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(79884, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "14")

        End If

        bDone = (gaProps.iGAI = 1) OrElse (gaProps.iGAI = 4)
        If (bDone) Then

            ' Load Integer Value
            sValue = "10"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(79887, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "10")

        End If

        ' The rule object is stamped with 79888 and case 1044 before the door-model question is
        ' read.
        oRule.SetMainProperties(79888, 0, 1044, 0, 0, 0)
        ' The door-model answer is looked up twice, once for each accepted value. Only
        ' `"Embossed"` or `"Flat"` triggers the subtraction.
        bDone = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat")
        If (bDone) Then

            ' Subtract
            sValue = "2"
            ' With the door-model condition met, 14 becomes 12 and 10 becomes 8. If no `iGAI`
            ' group matched, the empty `rc` becomes the `m_sError` message for rule 79888.
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "79888", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(79888, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2")

        End If

        ' For `iGAI` 6 or 7, Case 1044 then doubles this value, so an Embossed or Flat door gives
        ' 24 and any other door model gives 28.
        Return rc
    End Function
#End Region

#Region "Case 894"
    ' CASE 894 - WINDOW ASSEMBLY - SOLID HEIGHT
    Private Function GetWindowInstructionValue_Case894(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleapp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleapp
        Dim sExpectedValue As String = String.Empty
        Dim sSubtractFrom As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        ' The lookup attributes let the glass height of this window's current assembly be read as
        ' another instruction's value.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load option
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            ' The glass height replaces the empty `rc`. The solid height is one unit less, so a
            ' height of `"30"` gives 29.
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(70609, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")

            ' Subtract
            sValue = "1"
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70610", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70610, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

        End If

        Return rc
    End Function
#End Region

#Region "Case 895"
    ' CASE 895 - WINDOW ASSEMBLY - SOLID WIDTH
    Private Function GetWindowInstructionValue_Case895(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Local variables and objects
        Dim sValue As String = String.Empty
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleapp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleapp
        Dim sExpectedValue As String = String.Empty
        Dim sSubtractFrom As String = String.Empty
        Dim n1 As Single = 0
        Dim n2 As Single = 0
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bDone As Boolean = False

        bDone = True
        If (bDone) Then

            ' Load option
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(70611, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Load, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")

            ' Subtract
            sValue = "1"
            If (FormatAsSingle(rc, n1)) Then
                If (FormatAsSingle(sValue, n2)) Then
                    n1 = n1 - n2
                    rc = SingleToString(n1)
                Else
                    rc = sValue
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70612", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70612, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")

        End If

        Return rc
    End Function
#End Region

#End Region

End Class
