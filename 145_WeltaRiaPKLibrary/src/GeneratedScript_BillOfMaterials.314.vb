' Computes bill-of-materials instruction values as strings for cases 777, 785 and 782. Each case
' wraps the window, its parent wrapping and its grille application in a BOMRule, then runs
' numbered rules in a fixed order. A rule that fires either replaces the working value (logged as
' Set) or appends to it (logged as Append), and writes a history entry with the rule number and
' the new value. Larger rule groups live in helpers that take the working value as rc and return
' the updated string, so callers must pass in what they have built and store the result.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue Support Functions"

#Region "Case 777 GetWindowInstructionValue Support Functions"

    ''' <summary>
    ''' Builds the case 777 grille code. The R67458 helper assembles the code when the window has a
    ''' grille application, and three override rules may then replace it with a single space. The
    ''' result is an empty string when iGAI is 0 and no override fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case777(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnedValue As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim grilleApp As AGrilleApp = Nothing

        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp

        ' oRule is reused by every rule in this case. SetMainProperties is called with each rule
        ' number before that rule's conditions are read through CSRuleVariableValue.
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp

        Dim returnCode As String = String.Empty
        ' These property objects are built once and shared with the helpers. That lets the custom
        ' condition cached in winProps carry over from one rule to the next.
        Dim gaProps As New GrilleAppInfo_WNAIV777(grilleApp)
        Dim winProps As New WindowInfo_WNAIV777(window)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' When iGAI is zero the whole code-building macro is skipped, and ReturnedValue stays
        ' empty unless an override below sets it.
        If gaProps.iGAI <> 0 Then

#Region "Input Macro R67458"

            ' ReturnedValue is still empty at this point, so the helper starts from an empty rc
            ' and returns the complete code.
            ReturnedValue = GetWindowInstructionValue_Case777_R67458(AssemblyID, InstructionID, ReturnedValue, oRule, gaProps, winProps, oAttributes)

#End Region

        End If

        oRule.SetMainProperties(70303, Nothing, 777, Nothing, Nothing, Nothing)

        ' Rule 70303 fires for internal blinds glass, V-Groove glass or triple sealed glazing. It
        ' sets a single space rather than an empty string, and that space replaces any code the
        ' macro built.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then

            ReturnCode = " "
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(70303, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, " ")
        End If
        oRule.SetMainProperties(74722, Nothing, 777, Nothing, Nothing, Nothing)

        ' Rule 74722 needs series 1 or series 18 with thermo glazing on both sides, plus the
        ' assembly-name custom condition. The series 1 test is tried first, and the series 18 test
        ' runs only if the first one fails.
        Dim matchesRule As Boolean = winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If matchesRule Then
            ' The custom condition is evaluated at most once per winProps. The CFNotSet flag marks
            ' the cached CF value as unfilled, and clearing the flag makes every later read reuse
            ' the cached result.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            matchesRule = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not matchesRule Then
            matchesRule = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            If matchesRule Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                matchesRule = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If

        ' If either series branch matched, the code is replaced with a single space and logged
        ' under rule 74722.
        If matchesRule Then
            ReturnCode = " "
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(74722, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, " ")
        End If
        oRule.SetMainProperties(90252, Nothing, 777, Nothing, Nothing, Nothing)

        ' Rule 90252 also blanks the code when grille pattern 5 has no division type. All three
        ' overrides set the same space, so the result is one space whenever any of them fires,
        ' whatever the order.
        If winProps.iGPI = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV1_GPQA_GrilleDivisionTypeAnswer", RuleVariableTypes.Answer, winProps.QV1_GPQA_GrilleDivisionTypeAnswer, RuleSections.None, "GPQA", "Grille Division Type")) = "None" Then
            ReturnCode = " "
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(90252, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, " ")
        End If

        ' Example: a series 1 window whose glass type is V-Groove, Low-E/Argon returns a single
        ' space, even though the helper built a full code.
        Return ReturnedValue
    End Function

#Region "Case 777 Private Functions"

    ''' <summary>
    ''' Assembles the case 777 code in five parts: a series letter or CUS, an optional division
    ''' part, a dash, a grille smart code and an optional G. Example: series 1, Typical division,
    ''' parent value P, call height H, lookup value L and door model Flat gives TPH-LG. A series 5
    ''' window with a non-Typical division gives CUS- followed by the slider smart code.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case777_R67458(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV777, ByVal winProps As WindowInfo_WNAIV777, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnCode As String = String.Empty
        ' The lookup call takes its keys as strings, so the integer ids are converted with CStr
        ' just before the lookup.
        Dim iGAI As String = ""
        Dim iGPI As String = ""

#Region "Rule R67447 Footer"

        ' Series 1 starts the code with T, and series 4, 5, 18, 21 or 22 start it with S. Any
        ' other series leaves the incoming rc unchanged, and that value is empty when called from
        ' case 777.
        If winProps.iSeriesID = 1 Then
            ReturnCode = "T"
            rc = ReturnCode
            AddHistoryLogEntryStandardValueRule(67447, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "T")
        End If


#End Region
#Region "Rule R67448 Footer"

        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            ReturnCode = "S"
            rc = ReturnCode
            AddHistoryLogEntryStandardValueRule(67448, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "S")
        End If


#End Region
        oRule.SetMainProperties(68106, Nothing, Nothing, Nothing, Nothing, Nothing)

        ' A Typical division type appends two custom values after the series letter through the
        ' R68106 helper.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_GPQA_GrilleDivisionTypeAnswer", RuleVariableTypes.Answer, winProps.QV1_GPQA_GrilleDivisionTypeAnswer, RuleSections.None, "GPQA", "Grille Division Type")) = "Typical" Then

#Region "Input Macro R68106"

            rc = GetWindowInstructionValue_Case777_R68106(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

#End Region

        End If

        oRule.SetMainProperties(68107, Nothing, 777, Nothing, Nothing, Nothing)

        ' Any division answer other than Typical replaces everything built so far with CUS,
        ' including the series letter. This test and the one above compare the same answer, one
        ' for equality and one for inequality.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_GPQA_GrilleDivisionTypeAnswer", RuleVariableTypes.Answer, winProps.QV1_GPQA_GrilleDivisionTypeAnswer, RuleSections.None, "GPQA", "Grille Division Type")) <> "Typical" Then
            ReturnCode = "CUS"
            rc = ReturnCode
            AddHistoryLogEntryStandardValueRule(68107, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "CUS")
        End If

#Region "Rule R67450 Header"


#End Region
        ' The dash is appended unconditionally. It separates the leading part from the grille
        ' smart code, even when the leading part is empty.
        If True Then
            ReturnCode = "-"
            rc += ReturnCode
            AddHistoryLogEntryStandardValueRule(67450, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "-")
        End If

        oRule.SetMainProperties(67451, Nothing, 777, Nothing, Nothing, Nothing)

        ' Series 1 reads the grille smart code from lookup table 403, field 486, keyed by the
        ' grille application id and the grille pattern id. Every other series builds it with a
        ' custom function instead, so exactly one of the two appends runs.
        If winProps.iSeriesID = 1 Then
            oRule.SetLookupProperties(403, 486, "Smart Code 2PLUS2 Grills")
            iGAI = CStr(gaProps.iGAI)
            iGPI = CStr(winProps.iGPI)
#Region "Lookup Field Name 486"
            ReturnCode = DataAccess.LookupAttribute(iGAI, iGPI, String.Empty, "486")
#End Region ' 486
            ' Whatever the lookup returns is appended as is, so an empty lookup result leaves the
            ' code ending at the dash.
            rc += ReturnCode
            AddHistoryLogEntryLookupTableRule(67451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "Smart Code 2PLUS2 Grills")
        End If

        If winProps.iSeriesID <> 1 Then
            ' The history entry for this branch is written under rule number 67897, not the number
            ' last passed to SetMainProperties.
            ReturnCode = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            RC += ReturnCode
            AddHistoryLogEntryCustomFunctionRule(67897, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "GenerateSliderGrillSmartCode")
        End If

        oRule.SetMainProperties(81257, Nothing, 777, Nothing, Nothing, Nothing)

        ' Rule 81257 appends G for the Embossed, Flat, Cambered Top and Round Top door models. Any
        ' other answer leaves the code without the suffix.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV3_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV3_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV3_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Cambered Top" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV3_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Round Top" Then
            ReturnCode = "G"
            rc += ReturnCode
            AddHistoryLogEntryStandardValueRule(81257, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "G")
        End If

        ' Returns the assembled string, which the caller stores as its ReturnedValue before the
        ' override rules run.
        Return rc
    End Function

    ''' <summary>
    ''' Appends two custom-function results to rc in order: first the parent instruction value, then
    ''' the call height code. Both are concatenated directly, so an empty result from either adds
    ''' nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case777_R68106(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV777, ByVal winProps As WindowInfo_WNAIV777, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnCode As String = String.Empty

#Region "Rule R67449 Header"

        If True Then
            ' The history entry records rc after this append, so its value shows the partial code
            ' including the parent value.
            ReturnCode = CustomBOMValue("GETPARENTAINST789", New CustomBOMValueParam(oAttributes))
            rc += ReturnCode
            AddHistoryLogEntryCustomFunctionRule(67449, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "GETPARENTAINST789")
            ReturnCode = CustomBOMValue("SliderGetCallHeightCode", New CustomBOMValueParam(oAttributes))
            rc += ReturnCode
            AddHistoryLogEntryCustomFunctionRule(67923, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.ReturnTo, "SliderGetCallHeightCode")
        End If


#End Region

        Return rc
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Case 785 returns the fixed value 4.65625 for grille pattern 2 and an empty string for every
    ''' other pattern. Only window properties are read, so no grille application property object is
    ''' built.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case785(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnedValue As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim grilleApp As AGrilleApp = Nothing

        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp

        Dim returnCode As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV785(window)

        If winProps.iGPI = 2 Then

#Region "Rule R70931 Footer"

            ReturnCode = "4.65625"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(70931, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "4.65625")


#End Region

        End If

        Return ReturnedValue
    End Function

#End Region

#Region "GetWindowInstructionValue Support Functions"

#Region "Case 782 GetWindowInstructionValue Support Functions"

    ''' <summary>
    ''' Case 782 picks a part code by grille application id. Ids 1, 2, 3, 6 and 7 set fixed codes,
    ''' and ids 1, 2 and 4 then pass the current value through a helper that may replace it. Any
    ''' other id returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case782(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnedValue As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim grilleApp As AGrilleApp = Nothing

        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp

        Dim returnCode As String = String.Empty
        Dim gaProps As New GrilleAppInfo_WNAIV782(grilleApp)

        ' The id tests are separate Ifs, but iGAI holds a single value, so at most one fixed code
        ' is set.
        If gaProps.iGAI = 1 Then

#Region "Rule R86864 Footer"

            ReturnCode = "R156WHGRL"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(86864, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "R156WHGRL")


#End Region

        End If

        If gaProps.iGAI = 2 Then

#Region "Rule R86845 Footer"

            ReturnCode = "A152WHGRG"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(86845, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A152WHGRG")


#End Region

        End If

        If gaProps.iGAI = 3 Then

#Region "Rule R86846 Footer"

            ReturnCode = "A152WHGRG1"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(86846, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A152WHGRG1")


#End Region

        End If

        ' This runs after the fixed code for id 1 is set. The helper therefore receives R156WHGRL
        ' as its default and returns it unchanged unless a paint rule matches.
        If gaProps.iGAI = 1 Then

#Region "Input Macro R86848"

            ReturnedValue = GetWindowInstructionValue_Case782_R86848(AssemblyID, InstructionID, ReturnedValue, oRule, gaProps)

#End Region

        End If

        If gaProps.iGAI = 2 Then

#Region "Input Macro R86871"

            ' For id 2 the helper receives A152WHGRG as the current value, and its return value
            ' replaces ReturnedValue.
            ReturnedValue = GetWindowInstructionValue_Case782_R86871(AssemblyID, InstructionID, ReturnedValue, oRule, gaProps)

#End Region

        End If

        If gaProps.iGAI = 4 Then

#Region "Input Macro R67502"

            ' No fixed code is set for id 4 above, so this helper starts from an empty string.
            ReturnedValue = GetWindowInstructionValue_Case782_R67502(AssemblyID, InstructionID, ReturnedValue, oRule, gaProps)

#End Region

        End If

        ' Ids 6 and 7 have fixed codes and no helper, so their result is never changed after being
        ' set.
        If gaProps.iGAI = 6 Then

#Region "Rule R70555 Footer"

            ReturnCode = "A-96WVSDL7/8"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(70555, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A-96WVSDL7/8")


#End Region

        End If

        If gaProps.iGAI = 7 Then

#Region "Rule R70556 Footer"

            ReturnCode = "A-96WVSDL2"
            ReturnedValue = ReturnCode
            AddHistoryLogEntryStandardValueRule(70556, ReturnedValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A-96WVSDL2")


#End Region

        End If

        ' Only one id branch can run, so the value returned is whatever that branch last set, or
        ' empty for an unlisted id.
        Return ReturnedValue
    End Function

#Region "Case 782 Private Functions"

    ''' <summary>
    ''' Replaces the grille code with a painted variant when grilles are painted on one side only,
    ''' exterior or interior, in a listed color. Any other paint answer, configuration or color
    ''' keeps the incoming code.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case782_R86848(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV782) As String
        Dim returnCode As String = String.Empty

        oRule.SetMainProperties(86842, Nothing, 782, Nothing, Nothing, Nothing)

        ' AndAlso binds tighter than OrElse, so this condition reads as (Yes and exterior only and
        ' A-19) or (Yes and interior only and A-19).
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-19 gentek commercial brown" Then
            ReturnCode = "A156WHGRLA19"
            rc = ReturnCode
            AddHistoryLogEntryStandardValueRule(86842, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A156WHGRLA19")
        End If

        ' Rule 86843 runs after rule 86842, so if both fired the later code would win. Their color
        ' sets do not overlap, so at most one of them fires.
        oRule.SetMainProperties(86843, Nothing, 782, Nothing, Nothing, Nothing)

        ' Same structure with four groups: exterior only or interior only, each with A-23 or S-17.
        ' Both colors map to the same A23 code.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "S-17 Standard Matt Black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "S-17 Standard Matt Black" Then
            ReturnCode = "A156WHGRLA23"
            rc = ReturnCode
            AddHistoryLogEntryStandardValueRule(86843, RC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.ReturnTo, "A156WHGRLA23")
        End If

        ' Example: Yes, Painted Interior Side Only and S-17 Standard Matt Black turn R156WHGRL
        ' into A156WHGRLA23. Painted Exterior Side Only with A-19 gives A156WHGRLA19.
        Return rc
    End Function

#End Region

#End Region

#End Region

End Class
