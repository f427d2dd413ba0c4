' Computes bill-of-materials instruction values for a window as strings, with one private function
' per numbered case, callable only from within GeneratedScript_BillOfMaterials. Each function puts
' the window, its parent wrapping and its grille app into a fresh BOMRule and assigns a default
' value in an always-true block. It writes a history entry tagged with a rule number for every
' value it assigns, so the log lists the steps in the order they ran. Most cases stop at a fixed
' literal or a lookup of another instruction in the current assembly. Cases 134 and 135 replace
' their default with half of instruction KVAL.4.136.10 when a door panel or sidelite glass size
' answer contains "Round", and cases 115, 682 and 683 swap in another literal when either answer
' contains "Half". The functions share no state with one another beyond the helpers and m_sError
' they call.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports System.Math
Imports ZALDETIA.UDTLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the value of instruction KVAL.4.126.10 taken from the current assembly, with no
    ''' condition or arithmetic, and logs it as virtual-function rule 58557. Whatever the lookup
    ''' returns is passed back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case129(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        ' ReturnValue starts empty, so a rule area that assigned nothing would hand back an empty
        ' string; in every method here the always-true block assigns it first.
        Dim ReturnValue As String
        ReturnValue = String.Empty

        ' SourceWindow must not be Nothing, because reading ParentWrapping and Grilleapp on the
        ' next lines would fail before any rule runs.
        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ' The BOMRule bundles the window, its wrapping and its grille app so later rule calls can
        ' reach all three through one object; it is built fresh on each call, so no rule state
        ' carries over between calls or cases.
        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        ' sOutput holds each rule's output before it is copied into ReturnValue.
        Dim sOutput As String = String.Empty
        ' The lookup attributes pair the source window with AssemblyID and are handed to
        ' GetOtherAssemblyInstructionValue together with the "Current Assembly" label.
        Dim LookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Begin Rule Area

        If True Then 'Case 129
            ' The If True block always runs; it is the unconditional default rule for this case.
            sOutput = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "KVAL.4.126.10")
            ReturnValue = sOutput
            ' The history entry repeats the routine name and both arguments, so the lookup can be
            ' read back from the log. The -1, -1 pair and the Undefined target are passed the same
            ' way in every entry in this file, and NoFunction is used everywhere except the two
            ' division steps.
            AddHistoryLogEntryVirtualFunctionRule(58557, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.4.126.10"})
        End If

        ' ReturnValue holds the last value assigned in the rule area, which here is the lookup
        ' result.
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Always returns the literal "0" and logs it as standard-value rule 10368; the window,
    ''' wrapping and grille app are read, but the result does not depend on them.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case130(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 130
            sOutput = "0"
            ReturnValue = sOutput
            ' The last argument is the literal as written in the rule, logged next to the value
            ' actually returned; the two match because nothing changes the value between the
            ' assignment and the log call.
            AddHistoryLogEntryStandardValueRule(10368, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Same shape as case 130, returning "0" under rule 10369; only the rule number tells the two
    ''' apart in the history log.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case131(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 131
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(10369, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the text "0." with a trailing point, not "0", under rule 10370, so a string
    ''' comparison with cases 130 and 131 does not match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case132(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 132
            ' Kept exactly as "0." because the value is returned as a string and logged with the
            ' same text.
            sOutput = "0."
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(10370, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0.")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "0" under rule 10371; no answer or lookup is consulted.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case133(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 133
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(10371, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Starts from "0" (rule 10372). It replaces that with half of instruction KVAL.4.136.10 from
    ''' the current assembly when either the door panel glass size answer or the sidelite glass size
    ''' answer contains "Round"; otherwise it returns "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case134(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp

        ' lValue and rValue receive the parsed dividend and divisor for the division step; they
        ' start at zero and are only divided after FormatAsSingle has reported success for both.
        Dim lValue As Single = 0
        Dim rValue As Single = 0
        Dim sOutput As String = String.Empty
        'Initialize window info values

        Dim WindowInfoValues As New WindowInfo_WNAIV134(ThisWindow)

        ' Needed only by the lookup inside the conditional branch below, which supplies the
        ' dividend.
        Dim LookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Begin Rule Area

        If True Then 'Case 134
            ' This default is logged before the condition is tested, so the history shows rule
            ' 10372 even when the branch below overwrites the value.
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(10372, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        ' Stamps ThisRule with rule number 59026 and case number 134 before CSRuleVariableValue
        ' reads answers through it; inside the branch it is stamped again with 59027 before the
        ' division.
        ThisRule.SetMainProperties(59026, 0, 134, 0, 0, 0)

        ' Each half is true when the answer is non-empty and contains "Round", compared
        ' case-insensitively under the invariant culture. For example, a door panel answer of
        ' "Round Top" makes the first half true, and OrElse then skips the sidelite entirely. An
        ' empty door answer falls through to the sidelite test. Each answer is fetched twice, and
        ' IndexOf is only reached after the first fetch returned text.
        If Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0) OrElse
           Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            ' The fetched instruction value becomes the dividend; it is logged under 59026 before
            ' being halved, so the log shows both the raw value and the halved one.
            sOutput = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "KVAL.4.136.10")
            ReturnValue = sOutput
            AddHistoryLogEntryVirtualFunctionRule(59026, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.4.136.10"})
            ThisRule.SetMainProperties(59027, 0, 134, 0, 0, 0)
            ' sOutput is reused to hold the divisor text "2", which the final log entry also
            ' records as this rule's literal.
            sOutput = "2"
            ' Trace: a fetched "30" parses to 30 and "2" parses to 2, so lValue becomes 15 and
            ' ReturnValue becomes SingleToString(15). If the fetched text is non-empty but does
            ' not parse, neither branch runs and that text is returned unhalved.
            If (FormatAsSingle(ReturnValue, lValue)) Then ' First convert to numbers.

                If (FormatAsSingle(sOutput, rValue)) Then

                    lValue /= rValue
                    ReturnValue = SingleToString(lValue)

                Else

                    ' Reached only if the divisor text fails to parse; the divisor text itself
                    ' then replaces the value.
                    ReturnValue = sOutput

                End If

            ElseIf (ReturnValue.Length = 0) Then

                ' An empty lookup result is replaced by m_sError formatted with the rule number
                ' "59027" and the operation name "divide by".
                ReturnValue = String.Format(m_sError, "59027", "divide by")

            End If


            ' Logged with DivideByOpen and the literal "2" whichever path the division took,
            ' including the unparsed and formatted-message outcomes.
            AddHistoryLogEntryStandardValueRule(59027, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DivideByOpen, BomHistoryTargets.Undefined, "2")
        End If

        ' Returns "0" when neither answer contains "Round"; otherwise it returns the division
        ' result or one of its fallbacks.
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Same logic as case 134, including the same lookup and halving, but logged under rules 10373,
    ''' 59028 and 59029. A change to the condition or divisor in one of the two cases is not picked
    ''' up by the other.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case135(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp

        Dim lValue As Single = 0
        Dim rValue As Single = 0
        Dim sOutput As String = String.Empty
        'Initialize window info values

        Dim WindowInfoValues As New WindowInfo_WNAIV135(ThisWindow)

        Dim LookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Begin Rule Area

        If True Then 'Case 135
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(10373, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        ' Stamps rule 59028 and case 135 on ThisRule before the answers are read through it.
        ThisRule.SetMainProperties(59028, 0, 135, 0, 0, 0)

        ' True when either answer contains "Round" in any letter case, so "round" qualifies as
        ' well as "Round".
        If Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0) OrElse
           Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            ' Uses the same instruction key as case 134, KVAL.4.136.10, rather than a key specific
            ' to case 135.
            sOutput = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "KVAL.4.136.10")
            ReturnValue = sOutput
            AddHistoryLogEntryVirtualFunctionRule(59028, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.4.136.10"})
            ThisRule.SetMainProperties(59029, 0, 135, 0, 0, 0)
            sOutput = "2"
            ' Same three outcomes as in case 134: the halved numeric value, the unparseable text
            ' unchanged, or the formatted m_sError text when the lookup came back empty.
            If (FormatAsSingle(ReturnValue, lValue)) Then ' First convert to numbers.

                If (FormatAsSingle(sOutput, rValue)) Then

                    lValue /= rValue
                    ReturnValue = SingleToString(lValue)

                Else

                    ReturnValue = sOutput

                End If

            ElseIf (ReturnValue.Length = 0) Then

                ' The rule number in the message is "59029", matching the log entry below, not
                ' case 134's 59027.
                ReturnValue = String.Format(m_sError, "59029", "divide by")

            End If


            ' Logged with DivideByOpen, like the final entry of case 134.
            AddHistoryLogEntryStandardValueRule(59029, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.DivideByOpen, BomHistoryTargets.Undefined, "2")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Starts at "0" (rule 58558) and returns "12" instead when either glass size answer contains
    ''' "Half", ignoring case; no lookup or arithmetic is involved.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case682(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty
        ' The window info values supply the two answers fed into the condition; they are built
        ' from ThisWindow once and reused by every CSRuleVariableValue call below.
        Dim WindowInfoValues As New WindowInfo_WNAIV682(ThisWindow)

        'Begin Rule Area

        If True Then 'Case 682
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58558, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        ' Rule 59077 is stamped on ThisRule before the answers are read through it.
        ThisRule.SetMainProperties(59077, 0, 682, 0, 0, 0)

        ' Same shape as the "Round" tests in cases 134 and 135 but searching for "Half"; an answer
        ' containing "half" anywhere, such as "Half Lite", satisfies it.
        If Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) OrElse
           Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            ' Replaces the default entirely; the log then holds both the 58558 entry for "0" and
            ' the 59077 entry for "12".
            sOutput = "12"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(59077, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "12")

        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Same "Half" test as case 682, but the override is the text "XYZ" under rule 60410, so the
    ''' result is either "0" or "XYZ".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case683(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty
        ' Built from ThisWindow as in case 682; the answers it exposes are the only inputs to the
        ' condition.
        Dim WindowInfoValues As New WindowInfo_WNAIV683(ThisWindow)

        'Begin Rule Area

        If True Then 'Case 683
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58559, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        ' Rule 60410 is both stamped here and used for the log entry of the override.
        ThisRule.SetMainProperties(60410, 0, 683, 0, 0, 0)

        If Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) OrElse
           Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            sOutput = "XYZ"
            ReturnValue = sOutput
            ' The literal "XYZ" is logged and returned as written.
            AddHistoryLogEntryStandardValueRule(60410, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "XYZ")

        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "0" under rule 58560 without reading any answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case684(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 684
            sOutput = "0"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58560, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "0")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the two-character text "00", not "0", under rule 58561, so string comparisons
    ''' against the other zero cases will not match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case685(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 685
            sOutput = "00"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58561, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "00")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Defaults to "CUT" (rule 58545) and switches to "DLSP" (rule 59076) when either glass size
    ''' answer contains "Half", ignoring case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case115(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty
        Dim WindowInfoValues As New WindowInfo_WNAIV115(ThisWindow)

        'Begin Rule Area

        If True Then 'Case 115
            sOutput = "CUT"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58545, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "CUT")
        End If

        ' Rule 59076 is set before CSRuleVariableValue reads the answers through ThisRule.
        ThisRule.SetMainProperties(59076, 0, 115, 0, 0, 0)

        If Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV2_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) OrElse
           Not (String.IsNullOrEmpty(CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(ThisRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.IntegerString, WindowInfoValues.QV4_SidelitePanel_SideliteGlassSizeAnswer, 0, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            ' Because the default was logged first, a window with a "Half" answer leaves two
            ' history entries, 58545 then 59076, and returns the later value.
            sOutput = "DLSP"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(59076, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "DLSP")

        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "1STGLASS" under rule 58547 for every window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case116(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 116
            sOutput = "1STGLASS"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58547, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "1STGLASS")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "4" under rule 58546; this number is lower than case 116's 58547, so rule numbers do
    ''' not follow case order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case117(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 117
            sOutput = "4"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58546, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "4")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "5" under rule 58548 for every window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case118(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 118
            sOutput = "5"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58548, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "5")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "1" under rule 58549 for every window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case119(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 119
            sOutput = "1"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58549, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "1")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns "1STGLASS", the same text as case 116, but under rule 58550, so the two stay
    ''' separate in the history log.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case120(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ThisWindow As WeltaRia.AWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim ThisRule As BOMRule

        Dim ReturnValue As String
        ReturnValue = String.Empty

        ThisWindow = SourceWindow
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp

        ThisRule = New BOMRule()
        ThisRule.Window = ThisWindow
        ThisRule.Wrapping = ThisWrapping
        ThisRule.GrilleApp = ThisGrilleApp


        Dim sOutput As String = String.Empty

        'Begin Rule Area

        If True Then 'Case 120
            ' Kept in step with case 116 only by repeating the literal; the two methods share no
            ' constant.
            sOutput = "1STGLASS"
            ReturnValue = sOutput
            AddHistoryLogEntryStandardValueRule(58550, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoFunction, BomHistoryTargets.Undefined, "1STGLASS")
        End If

        ' As in the other constant cases, the value returned is exactly the literal logged above.
        Return ReturnValue

    End Function

End Class
