' Computes the text value of individual bill-of-materials window instructions, with one private
' function per case number. Each function takes the source window, the assembly ID and the
' instruction ID, and returns its value as a string. Every function follows the same path. It
' wraps the window, its parent wrapping and its grille app in a BOMRule and starts CurrentValue
' empty. It then assigns a value from a literal, from another assembly's instruction value or from
' a condition, and records each assignment through the inherited AddHistoryLogEntry methods under
' a numeric rule ID. Most cases return a fixed literal unconditionally, while Case157 and Case172
' choose between a lookup and a literal "0". The helpers for rules, lookups, parsing, custom
' conditions and logging come from NonCS_BillOfMaterials, and each function keeps its working
' state in per-call locals and in the WindowInfo objects it creates.
Imports WeltaRia
Imports ZALDETIA.DataAccessInterface
Imports System.Data.SqlClient
Imports System.Reflection

#Region "Aluminum"

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window_InstructionValue"

    ''' <summary>
    ''' Returns "0" unless at least one of the door panel or sidelite glass size answers is empty or
    ''' lacks "Round". In that case it returns the current assembly's "KVAL.5.136.10" instruction
    ''' value divided by 2. Example: door "Round Top" with sidelite "Round Arch" keeps "0", while
    ''' door "Square" with any sidelite answer gives the halved lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case157(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        ' The wrapping and grille app are read from the window, so SourceWindow must not be
        ' Nothing. Dereferencing it below raises a NullReferenceException before any rule runs.
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        ' The BOMRule bundles the window, wrapping and grille app. This lets every
        ' CSRuleVariableValue call below receive all three context objects through a single
        ' argument.
        Dim Fc3c180e171d1467398d179be01658bcf_Rule As New NonCS_BillOfMaterials.BOMRule()
        Fc3c180e171d1467398d179be01658bcf_Rule.Window = CurrentWindow
        Fc3c180e171d1467398d179be01658bcf_Rule.Wrapping = pwrapping
        Fc3c180e171d1467398d179be01658bcf_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult As String = String.Empty
        ' These are the working Single values for the division step: WInstructionValue receives
        ' the parsed dividend and later the quotient, and DInstructionValue receives the parsed
        ' divisor.
        Dim WInstructionValue As Single = 0
        Dim DInstructionValue As Single = 0

        ' One Boolean is reused, first for the unconditional default value and then for the glass
        ' size condition.
        Dim Tedcec5f477b4596b9903191249fbe16 As Boolean
        ' WindowInfo_WNAIV157 is built from the current window and supplies the QV2 and QV4 answer
        ' values that are wrapped in each RuleVariable.
        Dim Fc3c180e171d1467398d179be01658bcf_WindowInfo As New WindowInfo_WNAIV157(CurrentWindow)
        ' These lookup attributes pair the source window with the assembly ID. They are the
        ' context that GetOtherAssemblyInstructionValue receives when resolving "Current
        ' Assembly".
        Dim T9b0d12bf264a4b1f9c62f111345c5e81_LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Value 1 --------
        Tedcec5f477b4596b9903191249fbe16 = True

        ' The flag was set True on the line above, so "0" always becomes the default. That default
        ' is what gets returned when the later condition is false.
        If Tedcec5f477b4596b9903191249fbe16 Then

            Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult = "0"

            CurrentValue = Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult

            ' Rule 5574 logs the default and its raw text before the condition has a chance to
            ' overwrite it. As a result, the history shows both the default and any later
            ' replacement.
            Me.AddHistoryLogEntryStandardValueRule(5574, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")
        End If

        ' Sets the rule's main properties, starting with 59033, before the condition is evaluated.
        ' The same rule object is passed to every CSRuleVariableValue call, and 59033 is also the
        ' rule number logged when the lookup succeeds.
        Fc3c180e171d1467398d179be01658bcf_Rule.SetMainProperties(59033, 0, 157, 0, 0, 0)

        ' SelectQueryCaseStatement: 
        Tedcec5f477b4596b9903191249fbe16 =
                (True AndAlso Not (String.IsNullOrEmpty(Me.CSRuleVariableValue(Fc3c180e171d1467398d179be01658bcf_Rule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Interapp, Fc3c180e171d1467398d179be01658bcf_WindowInfo.QV2_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size"))) OrElse Me.CSRuleVariableValue(Fc3c180e171d1467398d179be01658bcf_Rule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Interapp, Fc3c180e171d1467398d179be01658bcf_WindowInfo.QV2_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")).IndexOf("Round", System.StringComparison.InvariantCultureIgnoreCase) < 0)) OrElse
                (True AndAlso Not (String.IsNullOrEmpty(Me.CSRuleVariableValue(Fc3c180e171d1467398d179be01658bcf_Rule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Interapp, Fc3c180e171d1467398d179be01658bcf_WindowInfo.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Size"))) OrElse Me.CSRuleVariableValue(Fc3c180e171d1467398d179be01658bcf_Rule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Interapp, Fc3c180e171d1467398d179be01658bcf_WindowInfo.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", System.StringComparison.InvariantCultureIgnoreCase) < 0))
        ' The expression is false only when both answers are non-empty and both contain "Round",
        ' ignoring case. OrElse short-circuits, so IndexOf runs only on a non-empty value, and
        ' each answer is fetched twice, once per test. Example: door "ROUND" with sidelite ""
        ' gives True, because the empty sidelite answer satisfies its own test.
        If Tedcec5f477b4596b9903191249fbe16 Then
            ' CaseStatementSelectQuery

            ' OtherAssemblyInstructionValue

            Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult = GetOtherAssemblyInstructionValue(T9b0d12bf264a4b1f9c62f111345c5e81_LookupRoutineAttributes, "Current Assembly", "KVAL.5.136.10")
            ' The looked-up value becomes the dividend. It may be empty or non-numeric; the
            ' division block below handles both of those cases.
            CurrentValue = Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult

            ' This is logged as a virtual-function rule, so the history records the function name
            ' and both of its arguments, not just the resulting value.
            Me.AddHistoryLogEntryVirtualFunctionRule(59033, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.5.136.10"})

            ' Switches the rule's main properties to 59034 for the divisor step, matching the
            ' history entry written after the division.
            Fc3c180e171d1467398d179be01658bcf_Rule.SetMainProperties(59034, 0, 157, 0, 0, 0)

            ' The divisor is kept as text so that it passes through the same FormatAsSingle parse
            ' as the dividend, rather than being used as a numeric constant.
            Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult = "2"

            ' perform division 
            If FormatAsSingle(CurrentValue, WInstructionValue) Then
                ' The quotient is computed only when both parses succeed. The code treats a True
                ' return from FormatAsSingle as meaning its Single argument has been filled.
                If FormatAsSingle(Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult, DInstructionValue) Then
                    ' Example: a lookup of "10" parses to 10, then 10 / 2 = 5, and
                    ' SingleToString(5) replaces CurrentValue. A lookup of "7" gives 3.5.
                    WInstructionValue /= DInstructionValue
                    CurrentValue = SingleToString(WInstructionValue)
                Else
                    ' When the divisor text does not parse, that text replaces CurrentValue
                    ' instead of the undivided lookup being kept.
                    CurrentValue = Fc3c180e171d1467398d179be01658bcf_InstructionlogicResult
                End If
            Else
                ' A non-empty but non-numeric lookup such as "N/A" is returned unchanged. Only an
                ' empty lookup is replaced by m_sError, formatted with the rule number "59034" and
                ' the operation text "divide by".
                If CurrentValue.Length = 0 Then CurrentValue = String.Format(m_sError, "59034", "divide by")
            End If

            ' end perform division
            Me.AddHistoryLogEntryStandardValueRule(59034, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Divisor, NonCS_BillOfMaterials.BomHistoryTargets.Value, "2")

        End If

        ' The result is "0" when the condition was false. Otherwise it is the quotient, the
        ' unparsed lookup text, the divisor text or the formatted error message.
        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "0" on every call and logs it under rule 5575. This is the one-value shape that most
    ''' functions in this region share.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case159(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        ' This is the same context setup as Case157: the wrapping and grille app are taken from
        ' the window, so a Nothing window fails here.
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim U18b0ef672c794668acf205a191530224_Rule As New NonCS_BillOfMaterials.BOMRule()
        U18b0ef672c794668acf205a191530224_Rule.Window = CurrentWindow
        U18b0ef672c794668acf205a191530224_Rule.Wrapping = pwrapping
        U18b0ef672c794668acf205a191530224_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim U18b0ef672c794668acf205a191530224_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim M012f9f68eb614e7ea0c90d720dd8c1e0_InstructionExec As Boolean = True

        ' The exec flag is declared True just above, so this branch always runs and CurrentValue
        ' is never returned empty.
        If M012f9f68eb614e7ea0c90d720dd8c1e0_InstructionExec Then

            U18b0ef672c794668acf205a191530224_InstructionlogicResult = "0"

            CurrentValue = U18b0ef672c794668acf205a191530224_InstructionlogicResult

            ' The literal is passed both as the current value and as the raw rule text, so the log
            ' entry shows the same string twice.
            Me.AddHistoryLogEntryStandardValueRule(5575, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "0" on every call, logged under rule 5576. Its result is identical to Case158 and
    ''' Case159; only the rule number differs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case160(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim B2183b4042de48229efa2b254a2252c5_Rule As New NonCS_BillOfMaterials.BOMRule()
        B2183b4042de48229efa2b254a2252c5_Rule.Window = CurrentWindow
        B2183b4042de48229efa2b254a2252c5_Rule.Wrapping = pwrapping
        B2183b4042de48229efa2b254a2252c5_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim B2183b4042de48229efa2b254a2252c5_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Ha8e25ad6faf4c68923e4f512ffc1a3f_InstructionExec As Boolean = True

        If Ha8e25ad6faf4c68923e4f512ffc1a3f_InstructionExec Then

            B2183b4042de48229efa2b254a2252c5_InstructionlogicResult = "0"

            CurrentValue = B2183b4042de48229efa2b254a2252c5_InstructionlogicResult

            ' Rule 5576 is what separates this case's history entry from the otherwise identical
            ' entries of Case158 and Case159.
            Me.AddHistoryLogEntryStandardValueRule(5576, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "0" on every call, logged under rule 5577. The functions here are not in case-number
    ''' order, so find a case by its name rather than by its position.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case158(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Uabf5eba0ee094bde98dc8fa27e02aae6_Rule As New NonCS_BillOfMaterials.BOMRule()
        Uabf5eba0ee094bde98dc8fa27e02aae6_Rule.Window = CurrentWindow
        Uabf5eba0ee094bde98dc8fa27e02aae6_Rule.Wrapping = pwrapping
        Uabf5eba0ee094bde98dc8fa27e02aae6_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Uabf5eba0ee094bde98dc8fa27e02aae6_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim V5ecb3357b904358bd4db57834d64122_InstructionExec As Boolean = True

        If V5ecb3357b904358bd4db57834d64122_InstructionExec Then

            Uabf5eba0ee094bde98dc8fa27e02aae6_InstructionlogicResult = "0"

            CurrentValue = Uabf5eba0ee094bde98dc8fa27e02aae6_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(5577, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns the two-character string "00". Because the value stays text, the leading zero is
    ''' kept, which would not happen with a numeric 0.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case161(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Eba6b4462f1645b6b11f0f561bd039c9_Rule As New NonCS_BillOfMaterials.BOMRule()
        Eba6b4462f1645b6b11f0f561bd039c9_Rule.Window = CurrentWindow
        Eba6b4462f1645b6b11f0f561bd039c9_Rule.Wrapping = pwrapping
        Eba6b4462f1645b6b11f0f561bd039c9_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Eba6b4462f1645b6b11f0f561bd039c9_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim S25f820f9dfb4d71997d96cf03f6cf2f_InstructionExec As Boolean = True

        If S25f820f9dfb4d71997d96cf03f6cf2f_InstructionExec Then

            ' The literal "00" is assigned directly with no parsing, so the zeros reach the caller
            ' unchanged.
            Eba6b4462f1645b6b11f0f561bd039c9_InstructionlogicResult = "00"

            CurrentValue = Eba6b4462f1645b6b11f0f561bd039c9_InstructionlogicResult

            ' Rule 5578 logs "00" verbatim as both the value and the raw text.
            Me.AddHistoryLogEntryStandardValueRule(5578, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "00")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns the literal "CUT" on every call and logs it under rule 10194. No window answer
    ''' affects the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case137(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim S425b71b2fc542b3919bf60c8efcf682_Rule As New NonCS_BillOfMaterials.BOMRule()
        S425b71b2fc542b3919bf60c8efcf682_Rule.Window = CurrentWindow
        S425b71b2fc542b3919bf60c8efcf682_Rule.Wrapping = pwrapping
        S425b71b2fc542b3919bf60c8efcf682_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim S425b71b2fc542b3919bf60c8efcf682_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim D7e0ca4b20224469a0fe392acf36ac9f_InstructionExec As Boolean = True

        If D7e0ca4b20224469a0fe392acf36ac9f_InstructionExec Then

            S425b71b2fc542b3919bf60c8efcf682_InstructionlogicResult = "CUT"

            CurrentValue = S425b71b2fc542b3919bf60c8efcf682_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10194, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CUT")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "2NDGLASS" on every call, logged under rule 10195. Case142 returns the same text
    ''' under rule 10199, so changing one does not change the other.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case138(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Icd1f8fb1a9984c81aaebf9d143786e8c_Rule As New NonCS_BillOfMaterials.BOMRule()
        Icd1f8fb1a9984c81aaebf9d143786e8c_Rule.Window = CurrentWindow
        Icd1f8fb1a9984c81aaebf9d143786e8c_Rule.Wrapping = pwrapping
        Icd1f8fb1a9984c81aaebf9d143786e8c_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Icd1f8fb1a9984c81aaebf9d143786e8c_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Ub27efe40e8ab422b9c0dadd7883d57e6_InstructionExec As Boolean = True

        If Ub27efe40e8ab422b9c0dadd7883d57e6_InstructionExec Then

            Icd1f8fb1a9984c81aaebf9d143786e8c_InstructionlogicResult = "2NDGLASS"

            CurrentValue = Icd1f8fb1a9984c81aaebf9d143786e8c_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10195, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "2NDGLASS")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "4" as a string under rule 10196. Any numeric use of the value is left to the
    ''' caller.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case139(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim M3c3a14a4d6db43a1a99c8eb4782ae1ff_Rule As New NonCS_BillOfMaterials.BOMRule()
        M3c3a14a4d6db43a1a99c8eb4782ae1ff_Rule.Window = CurrentWindow
        M3c3a14a4d6db43a1a99c8eb4782ae1ff_Rule.Wrapping = pwrapping
        M3c3a14a4d6db43a1a99c8eb4782ae1ff_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim M3c3a14a4d6db43a1a99c8eb4782ae1ff_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Ufedec465493a4db786356b0199ef3b76_InstructionExec As Boolean = True

        If Ufedec465493a4db786356b0199ef3b76_InstructionExec Then

            M3c3a14a4d6db43a1a99c8eb4782ae1ff_InstructionlogicResult = "4"

            CurrentValue = M3c3a14a4d6db43a1a99c8eb4782ae1ff_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10196, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "4")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "5" as a string and logs it under rule 10197. No condition or lookup is involved.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case140(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim B7206d35d36b41dfa791b26651825b44_Rule As New NonCS_BillOfMaterials.BOMRule()
        B7206d35d36b41dfa791b26651825b44_Rule.Window = CurrentWindow
        B7206d35d36b41dfa791b26651825b44_Rule.Wrapping = pwrapping
        B7206d35d36b41dfa791b26651825b44_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim B7206d35d36b41dfa791b26651825b44_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Bb01ce3186724b1993e96b83b317faca_InstructionExec As Boolean = True

        If Bb01ce3186724b1993e96b83b317faca_InstructionExec Then

            B7206d35d36b41dfa791b26651825b44_InstructionlogicResult = "5"

            CurrentValue = B7206d35d36b41dfa791b26651825b44_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10197, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "5")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "1" as a string and logs it under rule 10198.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case141(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Ae1b788ca71c43de8de5c808e59b79ed_Rule As New NonCS_BillOfMaterials.BOMRule()
        Ae1b788ca71c43de8de5c808e59b79ed_Rule.Window = CurrentWindow
        Ae1b788ca71c43de8de5c808e59b79ed_Rule.Wrapping = pwrapping
        Ae1b788ca71c43de8de5c808e59b79ed_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Ae1b788ca71c43de8de5c808e59b79ed_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim B6ef71fb210f4fae9161cfa73a2b1c28_InstructionExec As Boolean = True

        If B6ef71fb210f4fae9161cfa73a2b1c28_InstructionExec Then

            Ae1b788ca71c43de8de5c808e59b79ed_InstructionlogicResult = "1"

            CurrentValue = Ae1b788ca71c43de8de5c808e59b79ed_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10198, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "1")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "2NDGLASS", the same literal as Case138, logged under its own rule 10199 so the two
    ''' cases stay distinct in the history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case142(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim M93061798a1e47aeb24ce78f83dd24af_Rule As New NonCS_BillOfMaterials.BOMRule()
        M93061798a1e47aeb24ce78f83dd24af_Rule.Window = CurrentWindow
        M93061798a1e47aeb24ce78f83dd24af_Rule.Wrapping = pwrapping
        M93061798a1e47aeb24ce78f83dd24af_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim M93061798a1e47aeb24ce78f83dd24af_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim O49595ca667548179fea2537578ff4b5_InstructionExec As Boolean = True

        If O49595ca667548179fea2537578ff4b5_InstructionExec Then

            M93061798a1e47aeb24ce78f83dd24af_InstructionlogicResult = "2NDGLASS"

            CurrentValue = M93061798a1e47aeb24ce78f83dd24af_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(10199, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "2NDGLASS")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns the bracketed token "[LIWorkOrderNumber]" exactly as written. This method does not
    ''' substitute anything for the token.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case162(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Se6be4d35fa68468d83903e26b0082e38_Rule As New NonCS_BillOfMaterials.BOMRule()
        Se6be4d35fa68468d83903e26b0082e38_Rule.Window = CurrentWindow
        Se6be4d35fa68468d83903e26b0082e38_Rule.Wrapping = pwrapping
        Se6be4d35fa68468d83903e26b0082e38_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Se6be4d35fa68468d83903e26b0082e38_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Cce638d5629d4d7d9b525109d6c2d0a8_InstructionExec As Boolean = True

        If Cce638d5629d4d7d9b525109d6c2d0a8_InstructionExec Then

            Se6be4d35fa68468d83903e26b0082e38_InstructionlogicResult = "[LIWorkOrderNumber]"

            CurrentValue = Se6be4d35fa68468d83903e26b0082e38_InstructionlogicResult

            ' The history log stores the token text itself, not a resolved work order number.
            Me.AddHistoryLogEntryStandardValueRule(5579, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "[LIWorkOrderNumber]")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "00" under rule 5586. It matches Case161's literal, so the leading zero is kept here
    ''' as well.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case169(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim D4a09eef2839549dfa2b6f7d9d289e7f_Rule As New NonCS_BillOfMaterials.BOMRule()
        D4a09eef2839549dfa2b6f7d9d289e7f_Rule.Window = CurrentWindow
        D4a09eef2839549dfa2b6f7d9d289e7f_Rule.Wrapping = pwrapping
        D4a09eef2839549dfa2b6f7d9d289e7f_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim D4a09eef2839549dfa2b6f7d9d289e7f_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Ce709fea39ca4495b98b991e8c9aea29_InstructionExec As Boolean = True

        If Ce709fea39ca4495b98b991e8c9aea29_InstructionExec Then

            D4a09eef2839549dfa2b6f7d9d289e7f_InstructionlogicResult = "00"

            CurrentValue = D4a09eef2839549dfa2b6f7d9d289e7f_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(5586, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "00")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns "0" under rule 5587 on every call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case171(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim L4e1a3e0f93343929c47afeeb4a37181_Rule As New NonCS_BillOfMaterials.BOMRule()
        L4e1a3e0f93343929c47afeeb4a37181_Rule.Window = CurrentWindow
        L4e1a3e0f93343929c47afeeb4a37181_Rule.Wrapping = pwrapping
        L4e1a3e0f93343929c47afeeb4a37181_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim L4e1a3e0f93343929c47afeeb4a37181_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim Q95491d525a3423784d4feef5bafde1b_InstructionExec As Boolean = True

        If Q95491d525a3423784d4feef5bafde1b_InstructionExec Then

            L4e1a3e0f93343929c47afeeb4a37181_InstructionlogicResult = "0"

            CurrentValue = L4e1a3e0f93343929c47afeeb4a37181_InstructionlogicResult

            Me.AddHistoryLogEntryStandardValueRule(5587, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns a single space, which is non-empty. A String.IsNullOrEmpty check or a Length = 0
    ''' test would treat it as a set value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case170(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim F700f14acada4fe2a1e9d0dd58dc110b_Rule As New NonCS_BillOfMaterials.BOMRule()
        F700f14acada4fe2a1e9d0dd58dc110b_Rule.Window = CurrentWindow
        F700f14acada4fe2a1e9d0dd58dc110b_Rule.Wrapping = pwrapping
        F700f14acada4fe2a1e9d0dd58dc110b_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim F700f14acada4fe2a1e9d0dd58dc110b_InstructionlogicResult As String = String.Empty

        ' NONE (One value logic. No true false conditions)
        ' Value 1 --------

        Dim O09c6aa6cc50470f833562c5ebdfe0f5_InstructionExec As Boolean = True

        If O09c6aa6cc50470f833562c5ebdfe0f5_InstructionExec Then

            ' A single space is assigned, not String.Empty. Changing it to an empty string would
            ' alter how emptiness checks treat the result.
            F700f14acada4fe2a1e9d0dd58dc110b_InstructionlogicResult = " "

            CurrentValue = F700f14acada4fe2a1e9d0dd58dc110b_InstructionlogicResult

            ' The raw-text argument is also a single space, so the log shows a blank but present
            ' value.
            Me.AddHistoryLogEntryStandardValueRule(5588, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, " ")
        End If

        Return CurrentValue
    End Function
    ''' <summary>
    ''' Returns the current assembly's "Bore Backset" instruction value when the custom condition
    ''' ICAP223 holds, and "0" otherwise. The two select branches test the condition and its
    ''' negation, so exactly one of them assigns CurrentValue.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case172(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Prepare/Initialize values
        Dim CurrentValue As String = String.Empty

        ' Required variables
        Dim CurrentWindow As AWindow = SourceWindow
        Dim pwrapping As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pwrapping = CurrentWindow.ParentWrapping
        pGrilleApp = CurrentWindow.Grilleapp
        Dim Ud9aaf00a3c184cea91b4d3e1c3d983f0_Rule As New NonCS_BillOfMaterials.BOMRule()
        Ud9aaf00a3c184cea91b4d3e1c3d983f0_Rule.Window = CurrentWindow
        Ud9aaf00a3c184cea91b4d3e1c3d983f0_Rule.Wrapping = pwrapping
        Ud9aaf00a3c184cea91b4d3e1c3d983f0_Rule.GrilleApp = pGrilleApp

        ' START OF INSTRUCTION RULES


        Dim Ud9aaf00a3c184cea91b4d3e1c3d983f0_InstructionlogicResult As String = String.Empty

        ' One Boolean holds the result of each select test in turn: first the stored condition,
        ' then its negation.
        Dim V3e34873d7114be78f06f8fdbbe3ccb8 As Boolean
        ' WindowInfo_WNAIV172 holds the stored condition result CF_ICAP223 together with the
        ' CFNotSet_ICAP223 flag, which controls whether that result still needs to be computed.
        Dim Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo As New WindowInfo_WNAIV172(CurrentWindow)
        ' The lookup attributes are used twice: as the CustomCondition parameter and as the
        ' context for GetOtherAssemblyInstructionValue.
        Dim Ud9aaf00a3c184cea91b4d3e1c3d983f0_LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' SelectQueryCaseStatement: 
        If Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CFNotSet_ICAP223 Then
            ' CustomCondition is evaluated only while the flag is set. Clearing the flag
            ' afterwards makes later checks reuse the stored result instead of evaluating the
            ' condition again.
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CF_ICAP223 = Me.CustomCondition("ICAP223", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(Ud9aaf00a3c184cea91b4d3e1c3d983f0_LookupRoutineAttributes))
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CFNotSet_ICAP223 = False
        End If
        ' Reads the stored result rather than calling CustomCondition directly, so both branches
        ' see the same value.
        V3e34873d7114be78f06f8fdbbe3ccb8 = Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CF_ICAP223
        If V3e34873d7114be78f06f8fdbbe3ccb8 Then
            ' CaseStatementSelectQuery
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_InstructionlogicResult = GetOtherAssemblyInstructionValue(Ud9aaf00a3c184cea91b4d3e1c3d983f0_LookupRoutineAttributes, "Current Assembly", "Bore Backset")
            ' The lookup result is returned as is. An empty lookup therefore yields an empty
            ' return, because the Else branch cannot also run once this branch has.
            CurrentValue = Ud9aaf00a3c184cea91b4d3e1c3d983f0_InstructionlogicResult

            ' Logged under rule 5589 together with the function name and its two arguments,
            ' "Current Assembly" and "Bore Backset".
            Me.AddHistoryLogEntryVirtualFunctionRule(5589, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Backset"})


        End If


        ' SelectQueryCaseStatement: Else
        If Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CFNotSet_ICAP223 Then
            ' After the first check has cleared the flag, this block is skipped. The Else branch
            ' then works from the same stored result, which keeps the two branches consistent.
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CF_ICAP223 = Me.CustomCondition("ICAP223", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(Ud9aaf00a3c184cea91b4d3e1c3d983f0_LookupRoutineAttributes))
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CFNotSet_ICAP223 = False
        End If
        ' Negating the same stored value makes this branch the exact complement of the first. For
        ' example, a condition result of False selects "0".
        V3e34873d7114be78f06f8fdbbe3ccb8 = Not Ud9aaf00a3c184cea91b4d3e1c3d983f0_WindowInfo.CF_ICAP223
        If V3e34873d7114be78f06f8fdbbe3ccb8 Then
            ' CaseStatementSelectQuery
            Ud9aaf00a3c184cea91b4d3e1c3d983f0_InstructionlogicResult = "0"
            CurrentValue = Ud9aaf00a3c184cea91b4d3e1c3d983f0_InstructionlogicResult

            ' Rule 59035 logs the fallback "0" when ICAP223 does not hold.
            Me.AddHistoryLogEntryStandardValueRule(59035, CurrentValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Value, "0")


        End If


        ' End selection

        Return CurrentValue
    End Function

#End Region

End Class

#End Region
