' Decides one window part instruction value by walking a tree of rule methods, each of which takes
' the current value rc and returns it either unchanged or overwritten. The entry method splits on
' winProps.iSeriesID: series 18 goes to the slider screen colour branch, and every other series
' goes to the paint and grille-finish branch. Inside each branch, oRule is re-pointed to a rule id
' with SetMainProperties before that rule's condition reads questionnaire answers through
' CSRuleVariableValue. Every value a rule assigns is recorded with an AddHistoryLogEntry call.
' Rules run in a fixed order and a later match overwrites an earlier one, so the last matching
' rule decides the result; if none matches, the caller's rc comes back untouched.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Part Instruction Value Functions "

#Region " Window "

#Region " Part: DualPaneSealedInsulatedGrilleGlass (107) "

    ''' <summary>
    ''' Entry point for this case. rc carries the value decided so far and is threaded through every
    ''' helper. The two series tests are exact complements, so exactly one branch runs for any
    ''' series id.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68221(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Checking Option - Horizontal/DOR Sliding Window(18)
        If (Not (winProps.iSeriesID = 18)) Then
            ' Any series other than 18, for example 19 or 24, lands here. The paint and
            ' grille-finish rules may still leave rc as it was passed in if no answer matches.
            rc = GetWindowPartInstructionValue_Case267_R85123(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' SliderSpecialShape
        If (winProps.iSeriesID = 18) Then
            ' Series 18 only: the result then depends on the slider screen colour answer instead
            ' of the paint rules.
            rc = GetWindowPartInstructionValue_Case267_R85127(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns whatever the chosen branch produced. No default is substituted here, so an
        ' unmatched configuration yields the incoming rc.
        Return rc

    End Function

    ''' <summary>
    ''' Runs three rules in order. Rule 85122 sets "No" for the paint answers "No" and "Interior",
    ''' rule 87624 may set a finish code for two series, and rule 85125 handles the remaining paint
    ''' answers. Because the 85125 helper always assigns rc, any paint answer it accepts overrides
    ''' an earlier 87624 result.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85123(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Starts empty but is never returned directly; rc is what the caller receives.
        Dim sDefaultValue As String = String.Empty


        'Rule: What part is the grille/mullon instruction being written for (85122)
        oRule.SetMainProperties(85122, Nothing, Nothing, Nothing, 267, Nothing)
        ' The paint answer is fetched once per literal, and OrElse skips the second lookup when
        ' the first comparison already matched. This condition and the one for rule 85125 test
        ' disjoint answers, so at most one of them fires.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Interior") Then

            sDefaultValue = "No"

            rc = sDefaultValue
            ' Records the fixed value against rule 85122. The -1 argument and the two enum values
            ' are the same in every history call in this class.
            AddHistoryLogEntryStandardValueRule(85122, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        'Rule: Angled Grille Finish(87624)
        oRule.SetMainProperties(87624, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' VB gives AndAlso higher precedence than OrElse, so this reads as (series 19 and Clear
        ' Anodized) or (series 24 and Clear Anodized). Any other series skips the rule regardless
        ' of colour. The rule is evaluated independently of rule 85122, so it can replace that
        ' rule's "No".
        If (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Questions, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized") OrElse (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Questions, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized") Then
            ' Changes rc only for two specific part ids; every other part passes straight through.
            rc = GetWindowPartInstructionValue_Case267_R87624(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Rule: Grille Color(85125)
        oRule.SetMainProperties(85125, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Accepts the three paint answers that involve exterior painting. Worked example: series
        ' 19, Clear Anodized, part 503 and paint "Exterior". Rule 87624 first sets "S-14", then
        ' this branch replaces it with either "No" or the looked-up screen colour. A paint answer
        ' outside all five literals matches neither this rule nor rule 85122.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then

            rc = GetWindowPartInstructionValue_Case267_R85125(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)

        End If

        ' rc is now the output of the last rule that matched, in the order 85122, 87624, 85125.
        Return rc
    End Function


    ''' <summary>
    ''' Part-id filter for rule 87624: parts 503 and 504 get "S-14". Any other part id returns rc
    ''' unchanged, so an earlier "No" from rule 85122 can survive.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R87624(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty



        ' CostOptimization - (11/24/2010) - Added code to optimize SK_Grills parts
        If (PartID = 504) OrElse (PartID = 503) Then

            ' Fixed finish code. The same literal is passed separately to the history entry below,
            ' so the two are kept identical by hand.
            sDefaultValue = "S-14"

            rc = sDefaultValue
            ' The history entry is written under rule id 87623 with the literal "S-14".
            AddHistoryLogEntryStandardValueRule(87623, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "S-14")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Runs two rules whose conditions are exact complements. Rule 85124 tests whether the paint
    ''' colour or the exterior colour is one of two listed colours, and rule 85126 tests the
    ''' negation of that same four-way OR. Exactly one of them fires, so this method always assigns
    ''' rc and never returns the value it received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85125(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty



        'Rule: What part is the grille/mullon instruction being written for (85124)
        oRule.SetMainProperties(85124, Nothing, Nothing, Nothing, 267, Nothing)
        ' Any one of the four comparisons is enough. For example, paint colour "A-23 gentek black"
        ' with any exterior colour gives "No".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then

            sDefaultValue = "No"

            rc = sDefaultValue
            AddHistoryLogEntryStandardValueRule(85124, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        'Rule: What is the Grille color instruction (85126)
        oRule.SetMainProperties(85126, Nothing, Nothing, Nothing, 267, Nothing)
        ' Not(A Or B) AndAlso Not(C Or D) equals Not(A Or B Or C Or D), the inverse of the 85124
        ' condition. If one colour list is edited without the other, there is either a gap where
        ' rc keeps its incoming value or an overlap where this rule overwrites the "No".
        If Not ((CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black")) AndAlso Not ((CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-23 gentek black")) Then

            ' rc takes whatever GetOtherAssemblyInstructionValue returns for the current
            ' assembly's "Screen Color" instruction, with no check for an empty result.
            sDefaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Color")

            rc = sDefaultValue
            ' Virtual-function history entries carry the function description and both lookup
            ' arguments instead of a fixed value.
            AddHistoryLogEntryVirtualFunctionRule(85126, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "Get Other Assembly Instruction Value", "Current Assembly", "Screen Color")

        End If


        ' At this point rc is always either "No" or the looked-up screen colour.
        Return rc
    End Function

#End Region ' Part: DualPaneSealedInsulatedGrilleGlass (107)

#Region " Part: Screen (131) "

    ''' <summary>
    ''' Screen branch for series 18. It reads the slider screen colour answer: following the
    ''' exterior panel colour routes to rule 85133, and following the interior panel colour routes
    ''' to rule 85134. The two literals differ, so at most one helper runs, and any other answer
    ''' returns rc untouched.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85127(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Instruction - Screen Color(85133)
        oRule.SetMainProperties(85133, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Runs with oRule set to rule 85133.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV44_Screen_SliderScreenColorAnswer", RuleVariableTypes.String, winProps.QV44_Screen_SliderScreenColorAnswer, RuleSections.Questions, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")) Then
            rc = GetWindowPartInstructionValue_Case267_R85133(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        'Rule: Window.What is the screen color instruction? (85134)
        oRule.SetMainProperties(85134, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' The same answer is read again under rule 85134. If the first branch ran, this comparison
        ' is still evaluated but cannot match.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV44_Screen_SliderScreenColorAnswer", RuleVariableTypes.String, winProps.QV44_Screen_SliderScreenColorAnswer, RuleSections.Questions, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")) Then
            rc = GetWindowPartInstructionValue_Case267_R85134(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns the selected helper's result, or the incoming rc for any other screen colour
        ' answer.
        Return rc
    End Function

    ''' <summary>
    ''' Exterior-following screen colour, using the same paint split as the non-slider branch
    ''' through rules 85128 and 85129. The answers "No" and "Interior" yield "No", the three
    ''' exterior-painted answers defer to rule 85129, and any other paint answer leaves rc as
    ''' received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85133(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty

        'Rule: What part is the grille/mullon instruction being written for (85128)
        oRule.SetMainProperties(85128, Nothing, Nothing, Nothing, 267, Nothing)
        ' Same No/Interior test as rule 85122, under id 85128.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Interior") Then
            sDefaultValue = "No"

            rc = sDefaultValue
            AddHistoryLogEntryStandardValueRule(85128, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        ' Rule 85129 takes the exterior-paint path. Its answer set is disjoint from the 85128
        ' test, so at most one of the two assigns rc.
        oRule.SetMainProperties(85129, Nothing, Nothing, Nothing, Nothing, Nothing)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            rc = GetWindowPartInstructionValue_Case267_R85129(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Colour lookup for the exterior-following screen. Rules 85130 and 85131 test a condition and
    ''' its exact negation over paint colour and exterior colour, so one of them always assigns rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85129(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty

        'Rule: What part is the grille/mullon instruction being written for (85130)
        oRule.SetMainProperties(85130, Nothing, Nothing, Nothing, 267, Nothing)
        ' Example: exterior colour "A-19 gentek commercial brown" gives "No" whatever the paint
        ' colour is.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then


            sDefaultValue = "No"

            rc = sDefaultValue
            AddHistoryLogEntryStandardValueRule(85130, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        'Rule: What is the Grille color instruction (85131)
        oRule.SetMainProperties(85131, Nothing, Nothing, Nothing, 267, Nothing)
        ' Written as Not of the whole four-way OR, which is equivalent to the two-part form used
        ' for rule 85126.
        If Not ((CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Exterior Color")) = "A-23 gentek black")) Then

            ' Same current-assembly "Screen Color" lookup as rule 85126.
            sDefaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Color")

            rc = sDefaultValue
            AddHistoryLogEntryVirtualFunctionRule(85131, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "Get Other Assembly Instruction Value", "Current Assembly", "Screen Color")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Interior-following screen colour, mirroring the exterior path. Rule 85132 gives "No" for the
    ''' paint answers "No" and "Exterior". Rule 85135 covers "Interior" and both "Yes" answers, and
    ''' any other answer leaves rc as received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85134(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty

        'Rule: What part is the grille/mullon instruction being written for (85132)
        oRule.SetMainProperties(85132, Nothing, Nothing, Nothing, 267, Nothing)
        ' The literal is swapped compared with rule 85128: here "Exterior" yields "No", while
        ' "Interior" goes on to rule 85135.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Exterior") Then
            sDefaultValue = "No"

            rc = sDefaultValue
            AddHistoryLogEntryStandardValueRule(85132, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        'Rule: What is the screen color instruction (85135)
        oRule.SetMainProperties(85135, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Disjoint from the 85132 test; the five paint answers are split two to three between the
        ' rules.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            rc = GetWindowPartInstructionValue_Case267_R85135(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Interior-side colour lookup, with the same shape as the rule 85129 helper but testing
    ''' QV30_ColorFinish_InteriorColorAnswer in place of the exterior colour answer. Rules 85136 and
    ''' 85137 are exact complements, so rc is always assigned.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R85135(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sDefaultValue As String = String.Empty


        'Rule: What part is the grille/mullon instruction being written for (85136)
        oRule.SetMainProperties(85136, Nothing, Nothing, Nothing, 267, Nothing)
        ' A paint colour or interior colour equal to either listed colour gives "No". The exterior
        ' colour answer is not consulted on this path.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.String, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.String, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then


            sDefaultValue = "No"

            rc = sDefaultValue
            AddHistoryLogEntryStandardValueRule(85136, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "No")
        End If

        'Rule: What is the Grille color instruction (85137)
        oRule.SetMainProperties(85137, Nothing, Nothing, Nothing, 267, Nothing)
        ' Exact negation of the 85136 test. Any other pair of colour answers takes the current
        ' assembly's screen colour.
        If Not ((CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.String, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.String, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-23 gentek black")) Then

            sDefaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Color")

            rc = sDefaultValue
            ' Logged with the same function description and arguments as rules 85126 and 85131,
            ' distinguished only by rule id 85137.
            AddHistoryLogEntryVirtualFunctionRule(85137, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.InstructionSelected, BomHistoryTargets.WindowsDoorsandComponent, "Get Other Assembly Instruction Value", "Current Assembly", "Screen Color")

        End If

        ' Always "No" or the looked-up screen colour.
        Return rc

    End Function

#End Region ' Part: Screen (131)

#End Region ' Window

#End Region

End Class
