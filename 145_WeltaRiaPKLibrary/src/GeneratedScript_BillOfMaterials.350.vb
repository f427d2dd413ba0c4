' Computes string values for bill-of-materials window instructions, with one private function per
' instruction case that takes a window, an assembly ID and an instruction ID and returns the value
' as a string. Each case binds a BOMRule to the window, its parent wrapping and its grille app. It
' then gets a starting value from a lookup table, a question answer or the frame width, and logs
' each step through an AddHistoryLogEntry call keyed by a rule number. Cases 1108 and 1109 pass
' that value through a helper chosen by product type, which applies fixed arithmetic steps, some
' only for certain series IDs. They then reset the value to "0" for one operating-panel answer.
Imports System.Math
Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the lookup-table result for the window's Unit Type assembly answer, or an empty
    ''' string if the lookup gives nothing back.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case832(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '' Smart Code ODY-REN-BV 07 Assembly
        Dim rc As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim voParentWrapping As MIREVELWrapping = Nothing
        Dim voGrilleApp As AGrilleApp = Nothing
        voParentWrapping = win.ParentWrapping
        voGrilleApp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = voParentWrapping
        oRule.GrilleApp = voGrilleApp
        Dim sHistory As String = String.Empty
        Dim sResult As String = String.Empty
        Dim winProps As WindowInfo_WNAIV832 = New WindowInfo_WNAIV832(win)
        ' Rule 69179 for case 832 must be set on oRule before CSRuleVariableValue reads the
        ' question variable, because the same rule object carries the context for that read.
        oRule.SetMainProperties(69179, 0, 832, 0, 0, 0)
        ' The condition is always true, so the lookup and its history entry run on every call.
        If (6 = 6) Then
            'Lookup Value
            oRule.SetLookupProperties(407, 490, "Smart Code ODY-REN-BV 07 Assembly")
            ' sHistory holds the Unit Type assembly answer as resolved through the rule, and it
            ' becomes the lookup key for table 490.
            sHistory = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Assembly, "Unit Type", "Assembly"))
            ' DirectCast needs this instance to be a VSAPKLibrary at run time, or it throws
            ' InvalidCastException; the two empty strings leave the other lookup keys blank.
            sResult = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sHistory, String.Empty, String.Empty, "490")
            rc = sResult
            ' The history entry records the final rc, so an empty lookup result is logged as
            ' empty.
            AddHistoryLogEntryLookupTableRule(69179, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Smart Code ODY-REN-BV 07 Assembly")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Returns the current string answer of the Unit Type question "Internal Product SKU" for the
    ''' window, read through lookup attributes built from the window and assembly.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case921(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '' Get Question String Value (Window)
        Dim rc As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim voParentWrapping As MIREVELWrapping = Nothing
        Dim voGrilleApp As AGrilleApp = Nothing
        voParentWrapping = win.ParentWrapping
        voGrilleApp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = voParentWrapping
        oRule.GrilleApp = voGrilleApp
        Dim sResult As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (6 = 6) Then
            'Get Question String Value (Window)
            sResult = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Internal Product SKU")
            rc = sResult
            ' Logs rule 72043 with the returned value and the question it came from, so the
            ' history shows where the SKU value originated.
            AddHistoryLogEntryVirtualFunctionRule(72043, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Get Question String Value (Window)", "Unit Type", "Internal Product SKU")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Starts from the window's Frame Width, adjusts it by product type, and finally forces "0"
    ''' when the exterior-view operating panel is on the right; case 1109 mirrors this and forces
    ''' "0" for the left panel.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1108(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '' Get Dimension Value (Window)
        Dim rc As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim voParentWrapping As MIREVELWrapping = Nothing
        Dim voGrilleApp As AGrilleApp = Nothing
        voParentWrapping = win.ParentWrapping
        voGrilleApp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = voParentWrapping
        oRule.GrilleApp = voGrilleApp
        Dim sResult As String = String.Empty
        Dim winProps As WindowInfo_WNAIV1108 = New WindowInfo_WNAIV1108(win)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (6 = 6) Then
            'Get Dimension Value (Window)
            sResult = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(85205, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Get Dimension Value (Window)", "Frame Width")
        End If
        ' Each branch tests iPType against a different product type and hands the current rc to
        ' that type's helper, which returns the adjusted string; for other product types rc stays
        ' the raw frame width.
        If (winProps.iPType = ProductTypes.Picture) Then
            rc = GetWindowInstructionValue_Case1108_R85220(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType = ProductTypes.Bow) Then
            rc = GetWindowInstructionValue_Case1108_R85218(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType = ProductTypes.Transom) Then
            rc = GetWindowInstructionValue_Case1108_R85224(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Rule 85208 is set on oRule just before the panel check so the question variable is read
        ' under that rule; the check runs after the product-type adjustments, so its "0" overrides
        ' whatever they produced.
        oRule.SetMainProperties(85208, 0, 1108, 0, 0, 0)
        ' Only the exact answer "Right Operating Panel (Exterior View)" triggers the override; any
        ' other answer, including an empty one, keeps the adjusted width.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.WindowFamilyDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then
            'Use Standard Value
            sResult = "0"
            rc = sResult
            AddHistoryLogEntryStandardValueRule(85208, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "0")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Picture adjustment: subtract 0.125, divide by 3, then for series 5, 4, 21 or 22 subtract
    ''' 2.4375. For example, a width of 36 gives 35.875, then about 11.958333, then about 9.520833;
    ''' values are Single, so small rounding can appear.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1108_R85220(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1108, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        If (6 = 6) Then
            'Use Standard Value
            N = "0.125"
            ' The arithmetic uses v, which FormatAsSingle fills when it accepts rc. If rc is not
            ' numeric but non-empty, it passes through unchanged.
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    ' If the constant operand itself is not accepted, the step replaces rc with
                    ' that constant instead of combining them.
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc becomes m_sError formatted with this rule number and the verb. If
                ' that message does not parse as a number, later steps leave it as it is.
                rc = String.Format(m_sError, "85221", "subtract from")
            End If
            ' The history entry is written whether or not the arithmetic succeeded, so it records
            ' the resulting rc, error text included.
            AddHistoryLogEntryStandardValueRule(85221, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.125")
            'Use Standard Value
            N = "3"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85219", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85219, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "3")
        End If
        ' The series subtraction runs after the divide, so 2.4375 comes off the divided value, not
        ' the full width.
        If ((winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22)) Then
            'Use Standard Value
            N = "2.4375"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85222", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85222, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2.4375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Bow adjustment: halve the width, then for series 19, 2, 23 or 24 add 1. For example, a width
    ''' of 36 gives 18, then 19 for those series.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1108_R85218(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1108, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        If (6 = 6) Then
            'Use Standard Value
            N = "2"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85206", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85206, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "2")
        End If
        ' The addition follows the halving, so the 1 is added once to the half width rather than
        ' halved with it.
        If ((winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24)) Then
            'Use Standard Value
            N = "1"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v += sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85207", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(85207, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Transom adjustment applies all three steps in order: subtract 0.1875, divide by 4, add
    ''' 1.6875. For example, a width of 36 gives 35.8125, then 8.953125, then 10.640625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1108_R85224(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1108, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        If (6 = 6) Then
            'Use Standard Value
            N = "0.1875"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85223", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85223, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.1875")
            'Use Standard Value
            N = "4"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85225", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85225, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "4")
            'Use Standard Value
            N = "1.6875"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v += sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85226", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(85226, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.6875")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same steps as case 1108 with its own rule numbers; the product-type checks run
    ''' in the order Picture, Transom, Bow, which does not matter since each tests a different type.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '' Get Dimension Value (Window)
        Dim rc As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim voParentWrapping As MIREVELWrapping = Nothing
        Dim voGrilleApp As AGrilleApp = Nothing
        voParentWrapping = win.ParentWrapping
        voGrilleApp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = voParentWrapping
        oRule.GrilleApp = voGrilleApp
        Dim sResult As String = String.Empty
        Dim winProps As WindowInfo_WNAIV1109 = New WindowInfo_WNAIV1109(win)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (6 = 6) Then
            'Get Dimension Value (Window)
            sResult = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(85209, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Get Dimension Value (Window)", "Frame Width")
        End If
        If (winProps.iPType = ProductTypes.Picture) Then
            rc = GetWindowInstructionValue_Case1109_R85216(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType = ProductTypes.Transom) Then
            rc = GetWindowInstructionValue_Case1109_R85228(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType = ProductTypes.Bow) Then
            rc = GetWindowInstructionValue_Case1109_R85217(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Rule 85212 is set right before the panel check so the question variable is read under
        ' it; the "0" override comes after the product-type adjustment and replaces its result.
        oRule.SetMainProperties(85212, 0, 1109, 0, 0, 0)
        ' Only the exact answer "Left Operating Panel (Exterior View)" zeroes the value, the
        ' opposite side from case 1108.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.WindowFamilyDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
            'Use Standard Value
            sResult = "0"
            rc = sResult
            AddHistoryLogEntryStandardValueRule(85212, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "0")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same Picture arithmetic as the 1108 helper under rule numbers 85213, 85214 and
    ''' 85215. For example, 36 gives 35.875, then about 11.958333, then about 9.520833 for the
    ''' listed series.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1109_R85216(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1109, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        If (6 = 6) Then
            'Use Standard Value
            N = "0.125"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85213", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85213, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.125")
            'Use Standard Value
            N = "3"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85214", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85214, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "3")
        End If
        ' The series subtraction applies only to series IDs 5, 4, 21 and 22; other series keep the
        ' divided value.
        If ((winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22)) Then
            'Use Standard Value
            N = "2.4375"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85215", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85215, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2.4375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same Transom arithmetic as the 1108 helper under rules 85229, 85227 and 85230, so a
    ''' width of 36 still ends at 10.640625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1109_R85228(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1109, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        If (6 = 6) Then
            'Use Standard Value
            N = "0.1875"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v -= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85229", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85229, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.1875")
            'Use Standard Value
            N = "4"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85227", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85227, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "4")
            'Use Standard Value
            N = "1.6875"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v += sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85230", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(85230, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.6875")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same Bow arithmetic as the 1108 helper under rules 85210 and 85211: halve, then add
    ''' 1 for series 19, 2, 23 or 24.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1109_R85217(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1109, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim v, sv As Single
        Dim N As String = String.Empty
        v = 0
        sv = 0
        ' When called from case 1109 the product type is already Bow, so this test passes and the
        ' halving runs on that path.
        If (winProps.iPType = ProductTypes.Bow) Then
            'Use Standard Value
            N = "2"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v /= sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85210", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(85210, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "2")
        End If
        ' The series test is separate from the Bow test, so the addition depends only on the
        ' series ID once this helper is called.
        If ((winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24)) Then
            'Use Standard Value
            N = "1"
            If FormatAsSingle(rc, v) Then
                If FormatAsSingle(N, sv) Then
                    v += sv
                    rc = SingleToString(v)
                Else
                    rc = N
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85211", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(85211, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1")
        End If
        ' Returns the adjusted string, or the untouched input when it was neither numeric nor
        ' empty.
        Return rc
    End Function

End Class
