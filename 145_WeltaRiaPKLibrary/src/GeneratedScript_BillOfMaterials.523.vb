' Works out part quantity strings for a window's bill of materials, with one private function per
' case number. Each function takes the window's parent wrapping and grille app and puts them, with
' the window, into a new BOMRule. It then sets the quantity as a string and writes a history entry
' for every step, keyed by a rule ID and targeting PartQuantity. Most cases return a fixed value,
' and a few depend on the product type, the series ID or the frame sill type answer. Case612, and
' Case15 through its helper, start from the "GetOverallWidth" custom value and apply arithmetic
' steps in turn on the string rc, parsing with FormatAsSingle and converting back with
' SingleToString.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 7 returns "1" on every call. The If True block has no condition, so the value is
    ''' assigned and rule 14079 is logged each time.
    ''' </summary>
    Private Function GetWindowPartValue_Case7(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Starts as String.Empty. In cases whose only assignment sits behind a real condition,
        ' such as Case607 and Case598, this empty string is what the caller gets when the
        ' condition fails.
        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        ' SourceWindow must not be Nothing, because it is dereferenced here before any other work
        ' is done.
        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        ' The rule object bundles the window, the wrapping and the grille app. In Case15 it is
        ' handed to SetMainProperties and CSRuleVariableValue.
        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        ' The condition is constant, so this block always runs.
        If True Then
            rc = "1"
            result = rc
            ' Logged after result is assigned, so the entry records the value actually returned.
            ' The last argument repeats the literal operand "1" that was set.
            AddHistoryLogEntryStandardValueRule(14079, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same fixed quantity as Case7, "1", but it logs under rule 14121.
    ''' </summary>
    Private Function GetWindowPartValue_Case10(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(14121, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 14135.
    ''' </summary>
    Private Function GetWindowPartValue_Case12(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(14135, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 14131.
    ''' </summary>
    Private Function GetWindowPartValue_Case14(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(14131, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Starts the quantity at "1". When the frame sill type answer equals "Outswing Butt Sill", the
    ''' quantity is replaced by the width-based value from GetWindowPartValue_Case15_R79952.
    ''' </summary>
    Private Function GetWindowPartValue_Case15(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        ' The window info and the lookup attributes are built before the branch so they can be
        ' passed to the helper. They are constructed on every call, even when the sill type does
        ' not match.
        Dim winProps_WNPV15 As New GeneratedScript_BillOfMaterials.WindowInfo_WNPV15(windowProperties)
        Dim oAttributes_WNPV15 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(14083, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If

        ' Rule ID 79952 is set on oRule, the same number used in the helper's name, before
        ' CSRuleVariableValue reads oRule.
        oRule.SetMainProperties(79952, 0, 0, 0, 0, 0)
        ' Any other answer, including an empty one, skips the helper, and result stays at the "1"
        ' already logged under rule 14083.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, winProps_WNPV15.QV2_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Outswing Butt Sill" Then
            ' The helper's return value overwrites result. The "1" passed in as rc is discarded,
            ' because the helper replaces rc with the overall width at its first step.
            result = GetWindowPartValue_Case15_R79952(AssemblyID, PartID, result, oRule, winProps_WNPV15, oAttributes_WNPV15)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Computes quantity = overall width / 109 × 1.1, logging each step under rules 79951, 79953
    ''' and 79954. For example, a width of 218 gives 218 / 109 = 2, then 2 × 1.1 = 2.2.
    ''' </summary>
    Private Function GetWindowPartValue_Case15_R79952(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTest As String = String.Empty
        Dim fValue1 As Single = 0.0
        Dim fValue2 As Single = 0.0
        If True Then
            ' The custom value comes back as a string. It may not be numeric, and the parse checks
            ' below handle that case.
            sTest = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
            rc = sTest
            AddHistoryLogEntryCustomFunctionRule(79951, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CustomFunction, BomHistoryTargets.PartQuantity, "GetOverallWidth")
            sTest = "109"
            ' If rc does not parse as a number, the division is skipped. A non-empty rc, such as
            ' an earlier error text, passes through unchanged to the next step.
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTest, fValue2) Then
                    ' The divisor is the fixed literal 109, so this step never divides by zero.
                    fValue1 = fValue1 / fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTest
                End If
            Else
                ' Only an empty rc is replaced by the formatted m_sError message, which names rule
                ' 79953 and the "divide by" operation.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "79953", "divide by")
                End If
            End If
            ' Logged whether or not the division succeeded, so the history also shows error or
            ' pass-through values.
            AddHistoryLogEntryStandardValueRule(79953, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "109")
            ' The multiplication reads rc as left by the division. An error text from that step
            ' does not parse, so it flows straight through to the return value.
            sTest = "1.1"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTest, fValue2) Then
                    fValue1 = fValue1 * fValue2
                    ' Round with 1.0E-02 is applied only after the multiplication. The division
                    ' result above is converted to a string without rounding.
                    fValue1 = Round(fValue1, 1.0E-02)
                    rc = SingleToString(fValue1)
                Else
                    rc = sTest
                End If
            Else
                ' As with the division, only an empty rc gets the error message, here naming rule
                ' 79954 and "multiply by".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "79954", "multiply by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(79954, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MultiplyBy, BomHistoryTargets.PartQuantity, "1.1")
        End If


        ' Returns rc, the value after the last step, which may be a number string or an error
        ' text.
        Return rc
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 14170.
    ''' </summary>
    Private Function GetWindowPartValue_Case16(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(14170, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 90295.
    ''' </summary>
    Private Function GetWindowPartValue_Case616(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(90295, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 90271.
    ''' </summary>
    Private Function GetWindowPartValue_Case615(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(90271, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 90272.
    ''' </summary>
    Private Function GetWindowPartValue_Case614(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(90272, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 88109.
    ''' </summary>
    Private Function GetWindowPartValue_Case610(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(88109, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 88110.
    ''' </summary>
    Private Function GetWindowPartValue_Case611(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(88110, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Computes quantity = (overall width − 2.6875) / 192 × 1.15, with one history entry per step.
    ''' For example, a width of 194.6875 gives 192, then 1, then 1.15.
    ''' </summary>
    Private Function GetWindowPartValue_Case612(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        ' These attributes feed CustomBOMValue. They are built from the same window and assembly
        ' ID passed to this case.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim sTest As String = String.Empty
        Dim fValue1 As Single = 0.0
        Dim fValue2 As Single = 0.0
        If True Then
            ' The width string is logged under rule 88150 before any arithmetic, so the history
            ' shows the raw input.
            sTest = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
            rc = sTest
            AddHistoryLogEntryCustomFunctionRule(88150, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CustomFunction, BomHistoryTargets.PartQuantity, "GetOverallWidth")
            sTest = "2.6875"
            ' Each step parses the running rc. If rc is not numeric, a non-empty value carries
            ' forward untouched and an empty one becomes an error message.
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTest, fValue2) Then
                    ' Subtracts the fixed 2.6875. A width below that gives a negative quantity,
                    ' and nothing here clamps it.
                    fValue1 = fValue1 - fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTest
                End If
            Else
                If rc.Length = 0 Then
                    ' The error text names rule 88151 and "subtract from", so a failure can be
                    ' traced to this first step.
                    rc = String.Format(m_sError, "88151", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(88151, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.PartQuantity, "2.6875")
            sTest = "192"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTest, fValue2) Then
                    ' The divisor is the literal 192, which is never zero, so this step never
                    ' divides by zero.
                    fValue1 = fValue1 / fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTest
                End If
            Else
                If rc.Length = 0 Then
                    ' Reached only if rc became empty, and only then is the "divide by" error for
                    ' rule 88152 inserted.
                    rc = String.Format(m_sError, "88152", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(88152, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "192")
            sTest = "1.15"
            If FormatAsSingle(rc, fValue1) Then
                If FormatAsSingle(sTest, fValue2) Then
                    ' Unlike the Case15 helper, no Round call follows, so the full Single result
                    ' is converted by SingleToString.
                    fValue1 = fValue1 * fValue2
                    rc = SingleToString(fValue1)
                Else
                    rc = sTest
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88153", "multiply by")
                End If
            End If
            ' The final entry records the result after the multiplication under rule 88153, along
            ' with the operand "1.15".
            AddHistoryLogEntryStandardValueRule(88153, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MultiplyBy, BomHistoryTargets.PartQuantity, "1.15")

        End If

        ' Returns rc rather than result. In this case result is never assigned and stays empty.
        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed fractional quantity "0.5" and logs rule 89070.
    ''' </summary>
    Private Function GetWindowPartValue_Case613(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "0.5"
            result = rc
            AddHistoryLogEntryStandardValueRule(89070, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "0.5")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Defaults to "1" and raises it to "2" for movable product types.
    ''' </summary>
    Private Function GetWindowPartValue_Case604(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        ' The window info wrapper supplies iPType for the test below.
        Dim winProps_WNPV604 As New GeneratedScript_BillOfMaterials.WindowInfo_WNPV604(windowProperties)
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(85146, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        ' The default is assigned and logged first, so this override replaces it instead of adding
        ' to it.
        If winProps_WNPV604.iPType = ProductTypes.Movable Then
            rc = "2"
            result = rc
            ' For a movable product, both rule 85146 ("1") and rule 85147 ("2") appear in the
            ' history, and "2" is returned.
            AddHistoryLogEntryStandardValueRule(85147, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "2")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 85304.
    ''' </summary>
    Private Function GetWindowPartValue_Case605(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(85304, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 85380.
    ''' </summary>
    Private Function GetWindowPartValue_Case606(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(85380, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Has no default value: only series ID 18 gets a quantity of "2".
    ''' </summary>
    Private Function GetWindowPartValue_Case607(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        Dim winProps_WNPV607 As New GeneratedScript_BillOfMaterials.WindowInfo_WNPV607(windowProperties)
        ' For any other series, the block is skipped, nothing is logged and String.Empty is
        ' returned.
        If winProps_WNPV607.iSeriesID = 18 Then
            rc = "2"
            result = rc
            AddHistoryLogEntryStandardValueRule(85648, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "2")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 86979.
    ''' </summary>
    Private Function GetWindowPartValue_Case608(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(86979, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 88018.
    ''' </summary>
    Private Function GetWindowPartValue_Case609(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(88018, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 84111.
    ''' </summary>
    Private Function GetWindowPartValue_Case596(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(84111, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 84151.
    ''' </summary>
    Private Function GetWindowPartValue_Case597(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(84151, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Like Case607, it has no default: series ID 18 gets "0.1", and every other series gets
    ''' String.Empty with no history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case598(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        Dim winProps_WNPV598 As New GeneratedScript_BillOfMaterials.WindowInfo_WNPV598(windowProperties)
        ' This is the only assignment to result in this case, so the returned quantity depends
        ' entirely on this test.
        If winProps_WNPV598.iSeriesID = 18 Then
            rc = "0.1"
            result = rc
            AddHistoryLogEntryStandardValueRule(84505, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "0.1")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns "1" unconditionally and logs rule 84509.
    ''' </summary>
    Private Function GetWindowPartValue_Case599(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim result As String = String.Empty
        Dim windowProperties As WeltaRia.AWindow = SourceWindow
        Dim windowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim windowGridApp As WeltaRia.AGrilleApp = Nothing

        windowWrapping = windowProperties.ParentWrapping
        windowGridApp = windowProperties.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = windowProperties
        oRule.Wrapping = windowWrapping
        oRule.GrilleApp = windowGridApp

        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            result = rc
            AddHistoryLogEntryStandardValueRule(84509, result, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        Return result
    End Function

End Class
