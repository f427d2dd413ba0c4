' Works out bill-of-materials instruction values for a window. Each entry method takes the source
' window, an assembly ID and an instruction ID, and builds a BOMRule bound to that window, its
' parent wrapping and its grille app. Conditions read window question answers through
' CSRuleVariableValue, after SetMainProperties has put the rule number on the shared BOMRule. The
' rule helpers get the running answer as rc, may replace it, and return it, so a later rule in a
' chain overwrites an earlier one. Each value assignment is logged with a rule number through
' AddHistoryLogEntryStandardValueRule or AddHistoryLogEntryVirtualFunctionRule. If no condition
' matches, the entry method returns an empty string.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns "LowE Di89" whatever rc holds on entry, and logs it under entry 90519; the rule,
    ''' window properties and lookup attributes passed in are not read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1134_R90518(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1134, ByVal oAttributes As BOMLookupRoutineAttributes) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "LowE Di89"
            ' rc is passed ByVal, so this assignment changes only the local copy, and the caller
            ' sees the new value only through the return value.
            rc = strAnswer
            AddHistoryLogEntryStandardValueRule(90519, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "3" for every window and logs it under 67379; no question answer is read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case775(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String 'Window Instruction
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim sAnswer As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' SourceWindow is dereferenced here, so it must not be Nothing, or the call throws a
        ' NullReferenceException before any rule runs.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rValue As String = String.Empty
        If True Then
            rValue = "3"
            sAnswer = rValue
            AddHistoryLogEntryStandardValueRule(67379, sAnswer, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, rValue)
        End If

        Return sAnswer
    End Function
    ''' <summary>
    ''' Only sliding window types reach the glass-type chain; for any other type, or a missing type,
    ''' the result stays an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String 'Window Instruction
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim sAnswer As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV1136(oWindow)
        ' IndexOf with InvariantCultureIgnoreCase matches "Sliding" anywhere in the type and in
        ' any letter case, so "Double sliding" also qualifies. AndAlso means IndexOf is never
        ' called on a null or empty type.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sAnswer = GetWindowInstructionValue_Case1136_R90523(AssemblyID, InstructionID, sAnswer, oRule, winProps)
        End If

        Return sAnswer
    End Function
    ''' <summary>
    ''' Gate for the glass-type rules: they run only when the glazing method answer equals "Triple -
    ''' Sealed Unit". Otherwise rc comes back unchanged, which is empty when called from Case1136.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90523(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String
        ' Sets rule number 90524 on the shared oRule before CSRuleVariableValue reads it, so the
        ' lookup that follows runs under this rule's number.
        oRule.SetMainProperties(90524, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ListAnswer, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Window, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            rc = GetWindowInstructionValue_Case1136_R90524(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Five separate If blocks, not an ElseIf chain, each test the glass type answer. For a given
    ''' answer at most one of the first four matches, and the last fires only when none of them did.
    ''' For example, "Prime LowE" gives "LowE 366" (logged 90527), and an answer such as "Tinted"
    ''' gives "Clear" (logged 90531).
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90524(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String
        ' Each block sets its own rule number on oRule just before its test, so every lookup is
        ' made under the number of the rule that is deciding.
        oRule.SetMainProperties(90525, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Low-E/Argon" Then
            rc = GetWindowInstructionValue_Case1136_R90525(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        oRule.SetMainProperties(90526, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Prime LowE" Then
            rc = GetWindowInstructionValue_Case1136_R90526(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        ' "LowE-PLUS" maps to "LowE Di89", the same text that the Case1134 rule returns.
        oRule.SetMainProperties(90528, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "LowE-PLUS" Then
            rc = GetWindowInstructionValue_Case1136_R90528(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        ' The "Custom" answer has its own rule, giving "CUSTOM-N/A", so a custom glass type is
        ' never reported as Clear.
        oRule.SetMainProperties(90579, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Custom" Then
            rc = GetWindowInstructionValue_Case1136_R90579(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        oRule.SetMainProperties(90530, 0, 0, 0, 0, 0)
        ' Each of these four lookups reads the same answer again. Because AndAlso stops at
        ' the first mismatch, this branch runs only when the glass type is none of the three
        ' Low-E answers and not Custom. An empty answer also passes.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) <> "Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) <> "LowE-PLUS" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) <> "Prime LowE" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.ListAnswer, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) <> "Custom" Then
            rc = GetWindowInstructionValue_Case1136_R90530(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "LowE" for the "Low-E/Argon" glass type, logged under 90522; the incoming rc is
    ''' discarded.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90525(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "LowE"
            rc = strAnswer
            AddHistoryLogEntryStandardValueRule(90522, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "LowE 366" for "Prime LowE", logged under 90527.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90526(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "LowE 366"
            rc = strAnswer
            AddHistoryLogEntryStandardValueRule(90527, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "LowE Di89" for "LowE-PLUS", logged under 90529.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90528(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "LowE Di89"
            rc = strAnswer
            AddHistoryLogEntryStandardValueRule(90529, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "CUSTOM-N/A" for the "Custom" glass type, logged under 90580.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90579(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "CUSTOM-N/A"
            rc = strAnswer
            AddHistoryLogEntryStandardValueRule(90580, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Used for any glass type other than Low-E/Argon, LowE-PLUS, Prime LowE and Custom.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1136_R90530(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1136) As String 'Other Rule Actions
        Dim strAnswer As String = String.Empty

        If True Then
            strAnswer = "Clear"
            rc = strAnswer
            ' The history entry uses 90531, while the guard in the caller ran under rule number
            ' 90530.
            AddHistoryLogEntryStandardValueRule(90531, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, strAnswer)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns the backend name of the current answer to the window question "Door Model" in the
    ''' "Garden" section, with no condition. The history entry records the lookup's function name
    ''' and its two arguments.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case871(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String 'Virtual Function
        Dim oGrilleApp As AGrilleApp
        Dim oLookupContext As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim strAnswer As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim StringValue As String = String.Empty
        ' The lookup context ties together the source window and the assembly ID, and the answer
        ' lookup below reads through it.
        oLookupContext = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            StringValue = GetWindowQuestionCurrentAnswerBackendName(oLookupContext, "Garden", "Door Model")
            strAnswer = StringValue
            AddHistoryLogEntryVirtualFunctionRule(70224, strAnswer, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Get Question Current Answer Backend Name (Window)", {"Garden", "Door Model"})
        End If

        Return strAnswer
    End Function
    ''' <summary>
    ''' First sets the default "W141" (logged 80215). Then, when the paint answer is one of the
    ''' three exterior-paint answers, it replaces that default with the current assembly's "Exterior
    ''' Door Color" instruction value. For example, "Exterior" gives that colour value, while any
    ''' other paint answer keeps "W141".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1049(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String 'Window Instruction
        Dim oGrilleApp As AGrilleApp
        Dim oLookupContext As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim sAnswer As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim rValue As String = String.Empty
        ' Window properties are built before the default is set, because the paint condition below
        ' reads winProps.QV2_ColorFinish_PaintAnswer.
        Dim winProps As New WindowInfo_WNAIV1049(oWindow)

        oLookupContext = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            rValue = "W141"
            sAnswer = rValue
            AddHistoryLogEntryStandardValueRule(80215, sAnswer, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, rValue)
        End If

        oRule.SetMainProperties(80219, 0, 0, 0, 0, 0)
        ' OrElse stops at the first equal answer, and each comparison calls CSRuleVariableValue
        ' again with the same variable under rule number 80219.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.ListAnswer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.ListAnswer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.ListAnswer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            sAnswer = GetWindowInstructionValue_Case1049_R80219(AssemblyID, InstructionID, sAnswer, oRule, winProps, oLookupContext)
        End If

        Return sAnswer
    End Function
    ''' <summary>
    ''' Ignores the incoming rc and returns whatever the other-assembly lookup gives. If that lookup
    ''' returns an empty string, the empty string replaces the "W141" default.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1049_R80219(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1049, ByVal oAttributes As BOMLookupRoutineAttributes) As String 'Other Rule Actions
        Dim sAnswer As String = String.Empty

        If True Then
            sAnswer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
            rc = sAnswer
            AddHistoryLogEntryVirtualFunctionRule(80218, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", {"Current Assembly", "Exterior Door Color"})
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Two complementary AssemblyID tests choose exactly one of R81250 (IDs 20, 42, 43, 44, 66 and
    ''' 168) or R81251 (every other ID). A third test can then overwrite that result with the
    ''' current assembly's "Glass Moulding Interior Code". Because the third list shares no ID with
    ''' the first, the overwrite only ever follows R81251.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case616(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String 'Window Instruction
        Dim oGrilleApp As AGrilleApp
        Dim oLookupContext As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim sAnswer As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV616(oWindow)

        oLookupContext = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Example: AssemblyID 42 runs R81250 here, the next test is then false, and because 42 is
        ' not in the later list the R81250 result is returned.
        If AssemblyID = 20 OrElse AssemblyID = 42 OrElse AssemblyID = 43 OrElse AssemblyID = 44 OrElse AssemblyID = 66 OrElse AssemblyID = 168 Then
            sAnswer = GetWindowInstructionValue_Case616_R81250(AssemblyID, InstructionID, sAnswer, oRule, winProps, oLookupContext)
        End If

        ' This is the exact negation of the test above, so each AssemblyID takes exactly one of
        ' the two paths, and the result always comes from one of them.
        If AssemblyID <> 20 AndAlso AssemblyID <> 42 AndAlso AssemblyID <> 43 AndAlso AssemblyID <> 44 AndAlso AssemblyID <> 66 AndAlso AssemblyID <> 168 Then
            sAnswer = GetWindowInstructionValue_Case616_R81251(AssemblyID, InstructionID, sAnswer, oRule, winProps, oLookupContext)
        End If

        ' The list is not sorted, but only membership matters. It covers 224, 229–232, 234,
        ' 289–297 and 334–369, and leaves out 233. Example: AssemblyID 290 runs R81251 first, and
        ' its result is then replaced by the moulding code.
        If AssemblyID = 224 OrElse AssemblyID = 289 OrElse AssemblyID = 290 OrElse AssemblyID = 291 OrElse AssemblyID = 292 OrElse AssemblyID = 293 OrElse AssemblyID = 294 OrElse AssemblyID = 295 OrElse AssemblyID = 296 OrElse AssemblyID = 297 OrElse AssemblyID = 229 OrElse AssemblyID = 334 OrElse AssemblyID = 335 OrElse AssemblyID = 337 OrElse AssemblyID = 336 OrElse AssemblyID = 338 OrElse AssemblyID = 339 OrElse AssemblyID = 340 OrElse AssemblyID = 341 OrElse AssemblyID = 342 OrElse AssemblyID = 230 OrElse AssemblyID = 343 OrElse AssemblyID = 344 OrElse AssemblyID = 345 OrElse AssemblyID = 346 OrElse AssemblyID = 347 OrElse AssemblyID = 348 OrElse AssemblyID = 349 OrElse AssemblyID = 350 OrElse AssemblyID = 351 OrElse AssemblyID = 231 OrElse AssemblyID = 352 OrElse AssemblyID = 353 OrElse AssemblyID = 354 OrElse AssemblyID = 355 OrElse AssemblyID = 356 OrElse AssemblyID = 357 OrElse AssemblyID = 358 OrElse AssemblyID = 359 OrElse AssemblyID = 360 OrElse AssemblyID = 232 OrElse AssemblyID = 361 OrElse AssemblyID = 362 OrElse AssemblyID = 363 OrElse AssemblyID = 364 OrElse AssemblyID = 365 OrElse AssemblyID = 366 OrElse AssemblyID = 367 OrElse AssemblyID = 368 OrElse AssemblyID = 369 OrElse AssemblyID = 234 Then
            Dim StringValue As String = String.Empty
            StringValue = GetOtherAssemblyInstructionValue(oLookupContext, "Current Assembly", "Glass Moulding Interior Code")
            sAnswer = StringValue
            ' Logged as a virtual-function rule under 81252, with the lookup's function name and
            ' arguments recorded alongside the value.
            AddHistoryLogEntryVirtualFunctionRule(81252, sAnswer, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", {"Current Assembly", "Glass Moulding Interior Code"})
        End If

        Return sAnswer
    End Function
End Class
