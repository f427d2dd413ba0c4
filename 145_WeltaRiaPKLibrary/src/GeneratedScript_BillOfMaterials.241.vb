' Computes seal-related bill-of-materials assembly values for a window, with one dispatcher per
' instruction case and rule helpers that the dispatchers call. Each dispatcher builds a BOMRule
' from the window, its parent wrapping and its grille app, and wraps them in per-case info
' objects. It sets the result to "0" and logs that, then calls a helper only when the window's
' series ID is in a listed set. Helpers take the running result as a string, add fixed or
' custom-computed amounts when their conditions hold, log each step and return the new string.
' Amounts travel as text and are summed through FormatAsSingle and SingleToString, so a
' non-numeric string can replace the total or stop it from changing.
Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

''' <summary>
''' Adds 45 when the window meets the 6.8 or 6.10 frame-height condition, then separately adds 60
''' when it meets the 8 condition. For example, rc "0" with only the 8 condition true returns "60".
''' Each condition result is cached on winProps behind its CFNotSet flag, so a given CustomCondition
''' runs at most once per winProps instance and is reused by any later caller holding the same
''' object.
''' </summary>
Private Function GetWindowInstructionValue_Case1008_R76586(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, winProps as WindowInfo_WNAIV1008, oAttributes as NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
Dim sValue As String = String.Empty
Dim rcValue As Single = 0.0
Dim instValue As Single = 0.0

If winProps.CFNotSet_isCallFrameHeight68 Then
    winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_isCallFrameHeight68 = False
End If

Dim bCondition As Boolean = winProps.CF_isCallFrameHeight68
If Not bCondition Then
    If winProps.CFNotSet_isCallFrameHeight68 Then
        winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_isCallFrameHeight68 = False
    End If
    bCondition = winProps.CF_isCallFrameHeight68
End If
If Not bCondition Then
    If winProps.CFNotSet_isCallFrameHeight610 Then
        winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_isCallFrameHeight610 = False
    End If
    bCondition = winProps.CF_isCallFrameHeight610
End If

If bCondition Then

    sValue = "45"

    ' When rc and sValue both convert, they are added and rc is rewritten. When only rc converts,
    ' sValue replaces it outright. When rc does not convert and is empty, rc becomes an error text
    ' built from m_sError with the logged number and "add to". A non-empty, non-numeric rc is left
    ' as it is. Example: rc "0" plus "45" gives "45".
    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76585", "add to")
    End If

    ' Logged whether or not the addition succeeded; rc is passed as it stands after this step, and
    ' the added amount is passed as the last argument.
    AddHistoryLogEntryStandardValueRule(76585, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "45")

End If

' Checked independently of the height 6.8/6.10 branch, so a window meeting both conditions would
' receive 45 plus 60, which is 105.
If winProps.CFNotSet_isCallFrameHeight8 Then
    winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_isCallFrameHeight8 = False
End If

If winProps.CF_isCallFrameHeight8 Then

    sValue = "60"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76587", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76587, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "60")

End If

GetWindowInstructionValue_Case1008_R76586 = rc

End Function

''' <summary>
''' Dispatcher for case 1022: it prepares the rule context, seeds the result with "0" and then
''' applies the screen-dependent additions for the listed series.
''' </summary>
Private Function GetWindowInstructionValue_Case1022(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String

Dim oWindow As WeltaRia.AWindow = SourceWindow
Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
Dim oRule As NonCS_BillOfMaterials.BOMRule

Dim rc as String = String.Empty

oWrapping = oWindow.ParentWrapping
oGrilleApp = oWindow.Grilleapp

' Set up the Rule object for BOM
oRule = New NonCS_BillOfMaterials.BOMRule
oRule.Window = oWindow
oRule.Wrapping = oWrapping
oRule.GrilleApp = oGrilleApp

Dim sValue As String = String.Empty
Dim bProceed As Boolean

Dim winProps As New WindowInfo_WNAIV1022(oWindow)


bProceed = True
' bProceed is forced to True, so this base step always runs and logs the starting "0" with the
' Assemble action before any additions.
If bProceed Then
    sValue = "0"

    rc = sValue
    AddHistoryLogEntryStandardValueRule(76312, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assemble, BomHistoryTargets.Seals, "0")
End If

' Windows in any series outside this list skip the helper and return "0".
bProceed = winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
If bProceed Then


    rc = GetWindowInstructionValue_Case1022_R76744(AssemblyID, InstructionID, rc, oRule, winProps)

End If

GetWindowInstructionValue_Case1022 = rc

End Function

''' <summary>
''' Passes rc through to the additions helper only when the screen option answer is not "No Screen",
''' "None" or "Unanswered"; otherwise rc comes back unchanged.
''' </summary>
Private Function GetWindowInstructionValue_Case1022_R76744(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, winProps as WindowInfo_WNAIV1022) As String

' Set on oRule before the CSRuleVariableValue calls below, which all receive the same oRule.
oRule.SetMainProperties(76609, 0, 0, 0, 0, 0)
' Each comparison builds a new RuleVariable and calls CSRuleVariableValue again. AndAlso stops at
' the first comparison that hits an excluded answer.
If CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.UserQuestion, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) <> "No Screen" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.UserQuestion, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) <> "None" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.UserQuestion, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) <> "Unanswered" Then
    rc = GetWindowInstructionValue_Case1022_R76609(AssemblyID, InstructionID, rc, oRule, winProps)
End If


GetWindowInstructionValue_Case1022_R76744 = rc

End Function

''' <summary>
''' Starting from "0", the two unconditional blocks give "240". Series 5, 6 or 21 then add 120 for
''' "360", while series 4, 2, 19, 22, 23 or 24 add 150 for "390".
''' </summary>
Private Function GetWindowInstructionValue_Case1022_R76609(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, winProps as WindowInfo_WNAIV1022) As String
Dim sValue As String = String.Empty
Dim rcValue As Single = 0.0
Dim instValue As Single = 0.0

' The condition is the literal True, so this block and the next always run whenever the helper is
' called.
If True Then

    sValue = "120"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76608", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76608, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "120")

End If

If True Then

    sValue = "120"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76614", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76614, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "120")

End If

' This series set and the one in the next block do not overlap, and together they match the
' Case1022 filter. So when the helper is reached through that dispatcher, exactly one of the two
' blocks applies.
If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 Then

    sValue = "120"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76615", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76615, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "120")

End If

If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then

    sValue = "150"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76617", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76617, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "150")

End If

GetWindowInstructionValue_Case1022_R76609 = rc

End Function

''' <summary>
''' Dispatcher for case 1031: it seeds "0" and, for the listed series, adds assembly labour through
''' its helper.
''' </summary>
Private Function GetWindowInstructionValue_Case1031(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String

Dim oWindow As WeltaRia.AWindow = SourceWindow
Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
Dim oRule As NonCS_BillOfMaterials.BOMRule

Dim rc as String = String.Empty

oWrapping = oWindow.ParentWrapping
oGrilleApp = oWindow.Grilleapp

' Set up the Rule object for BOM
oRule = New NonCS_BillOfMaterials.BOMRule
oRule.Window = oWindow
oRule.Wrapping = oWrapping
oRule.GrilleApp = oGrilleApp

Dim sValue As String = String.Empty
Dim bProceed As Boolean

Dim winProps As New WindowInfo_WNAIV1031(oWindow)


bProceed = True
If bProceed Then
    sValue = "0"

    rc = sValue
    AddHistoryLogEntryStandardValueRule(76618, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assemble, BomHistoryTargets.Seals, "0")
End If

' Same series list as case 1022; other series return the base "0".
bProceed = winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
If bProceed Then


    rc = GetWindowInstructionValue_Case1031_R76745(AssemblyID, InstructionID, rc, oRule, winProps)

End If

GetWindowInstructionValue_Case1031 = rc

End Function

''' <summary>
''' Adds 225 only when the unit type assembly answer is exactly "Assembled", turning a base of "0"
''' into "225". Any other answer returns rc unchanged and writes no log entry.
''' </summary>
Private Function GetWindowInstructionValue_Case1031_R76745(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, winProps as WindowInfo_WNAIV1031) As String
Dim sValue As String = String.Empty
Dim rcValue As Single = 0.0
Dim instValue As Single = 0.0

' Passes 1031 in the third position, where the other SetMainProperties calls here pass 0.
oRule.SetMainProperties(76619, 0, 1031, 0, 0, 0)
If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.UserQuestion, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Assembled" Then

    sValue = "225"

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76619", "add to")
    End If

    AddHistoryLogEntryStandardValueRule(76619, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "225")

End If

GetWindowInstructionValue_Case1031_R76745 = rc

End Function

''' <summary>
''' Dispatcher for case 1029: it builds both grille-app and window info objects, plus lookup
''' attributes that are handed to the helper for its custom value call.
''' </summary>
Private Function GetWindowInstructionValue_Case1029(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String

Dim oWindow As WeltaRia.AWindow = SourceWindow
Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
Dim oRule As NonCS_BillOfMaterials.BOMRule

Dim rc as String = String.Empty

oWrapping = oWindow.ParentWrapping
oGrilleApp = oWindow.Grilleapp

' Set up the Rule object for BOM
oRule = New NonCS_BillOfMaterials.BOMRule
oRule.Window = oWindow
oRule.Wrapping = oWrapping
oRule.GrilleApp = oGrilleApp

Dim sValue As String = String.Empty
Dim bProceed As Boolean

Dim gaProps As New GrilleAppInfo_WNAIV1029(oGrilleApp)
Dim winProps As New WindowInfo_WNAIV1029(oWindow)
' Built from the source window and AssemblyID and passed through to CustomBOMValue in the helper.
Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


bProceed = True
If bProceed Then
    sValue = "0"

    rc = sValue
    AddHistoryLogEntryStandardValueRule(76313, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assemble, BomHistoryTargets.Seals, "0")
End If

' Must come before the filter below, because that filter calls CSRuleVariableValue with oRule.
oRule.SetMainProperties(76652, 0, 0, 0, 0, 0)
' AndAlso binds tighter than OrElse, so the "Prima" door model check applies only to series 2.
' Series 5, 4, 6, 21, 22 and 23 pass regardless of the door model. Because OrElse short-circuits,
' the door model lookup runs only when series 5 and 4 have already failed and the series is 2.
bProceed = winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.UserQuestion, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Prima" OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23
If bProceed Then


    rc = GetWindowInstructionValue_Case1029_R76652(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

End If

GetWindowInstructionValue_Case1029 = rc

End Function

''' <summary>
''' Adds the custom glueing labour value only when the grille app's iGAI is 6 or 7; for any other
''' iGAI, rc is returned untouched.
''' </summary>
Private Function GetWindowInstructionValue_Case1029_R76652(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, gaProps as GrilleAppInfo_WNAIV1029, winProps as WindowInfo_WNAIV1029, oAttributes as NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
Dim sValue As String = String.Empty
Dim rcValue As Single = 0.0
Dim instValue As Single = 0.0

If gaProps.iGAI = 6 OrElse gaProps.iGAI = 7 Then

    ' The custom result is a string. If it does not convert, the summation below replaces rc with
    ' it instead of adding.
    sValue = CustomBOMValue("GetLabourForSDLGlueing", new NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76651", "add to")
    End If

    ' Logged through the custom-function variant, with the function name in place of a fixed
    ' amount.
    AddHistoryLogEntryCustomFunctionRule(76651, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "GetLabourForSDLGlueing")

End If

GetWindowInstructionValue_Case1029_R76652 = rc

End Function

''' <summary>
''' Dispatcher for case 1028: it applies the glueing labour helper only for series 19 and 24.
''' </summary>
Private Function GetWindowInstructionValue_Case1028(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String

Dim oWindow As WeltaRia.AWindow = SourceWindow
Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
Dim oRule As NonCS_BillOfMaterials.BOMRule

Dim rc as String = String.Empty

oWrapping = oWindow.ParentWrapping
oGrilleApp = oWindow.Grilleapp

' Set up the Rule object for BOM
oRule = New NonCS_BillOfMaterials.BOMRule
oRule.Window = oWindow
oRule.Wrapping = oWrapping
oRule.GrilleApp = oGrilleApp

Dim sValue As String = String.Empty
Dim bProceed As Boolean

Dim gaProps As New GrilleAppInfo_WNAIV1028(oGrilleApp)
Dim winProps As New WindowInfo_WNAIV1028(oWindow)
Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


bProceed = True
If bProceed Then
    sValue = "0"

    rc = sValue
    AddHistoryLogEntryStandardValueRule(76314, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assemble, BomHistoryTargets.Seals, "0")
End If

' Only series 19 and 24 reach the helper; all others return "0".
bProceed = winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24
If bProceed Then


    rc = GetWindowInstructionValue_Case1028_R76649(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

End If

GetWindowInstructionValue_Case1028 = rc

End Function

''' <summary>
''' Follows the same glueing logic as the case 1029 helper, but logs under its own number.
''' </summary>
Private Function GetWindowInstructionValue_Case1028_R76649(AssemblyID As Integer, InstructionID As Integer, ByVal rc As String, oRule As NonCS_BillOfMaterials.BOMRule, gaProps as GrilleAppInfo_WNAIV1028, winProps as WindowInfo_WNAIV1028, oAttributes as NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
Dim sValue As String = String.Empty
Dim rcValue As Single = 0.0
Dim instValue As Single = 0.0

If gaProps.iGAI = 6 OrElse gaProps.iGAI = 7 Then

    sValue = CustomBOMValue("GetLabourForSDLGlueing", new NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))

    If FormatAsSingle(rc, rcValue) Then
        If FormatAsSingle(sValue, instValue) Then
            rcValue = rcValue + instValue
            rc = SingleToString(rcValue)
        Else
            rc = sValue
        End If
    ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "76647", "add to")
    End If

    AddHistoryLogEntryCustomFunctionRule(76647, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assembly, BomHistoryTargets.Seals, "GetLabourForSDLGlueing")

End If

GetWindowInstructionValue_Case1028_R76649 = rc

End Function

''' <summary>
''' Dispatcher for case 1024: it builds window info and lookup attributes, seeds "0" and calls its
''' helper for series 19 and 24.
''' </summary>
Private Function GetWindowInstructionValue_Case1024(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String

Dim oWindow As WeltaRia.AWindow = SourceWindow
Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
Dim oRule As NonCS_BillOfMaterials.BOMRule

Dim rc as String = String.Empty

oWrapping = oWindow.ParentWrapping
oGrilleApp = oWindow.Grilleapp

' Set up the Rule object for BOM
oRule = New NonCS_BillOfMaterials.BOMRule
oRule.Window = oWindow
oRule.Wrapping = oWrapping
oRule.GrilleApp = oGrilleApp

Dim sValue As String = String.Empty
Dim bProceed As Boolean

Dim winProps As New WindowInfo_WNAIV1024(oWindow)
Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


bProceed = True
If bProceed Then
    sValue = "0"

    rc = sValue
    AddHistoryLogEntryStandardValueRule(76315, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assemble, BomHistoryTargets.Seals, "0")
End If

' Same series filter as case 1028; any other series returns the base "0".
bProceed = winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24
If bProceed Then


    ' Receives the seeded rc along with the rule, window info and attributes built above, and its
    ' result becomes the return value.
    rc = GetWindowInstructionValue_Case1024_R76446(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

End If

GetWindowInstructionValue_Case1024 = rc

End Function

End Class
