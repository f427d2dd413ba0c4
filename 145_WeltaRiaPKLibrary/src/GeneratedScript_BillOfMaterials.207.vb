' Computes the string value of several window bill-of-materials instructions by running a fixed
' chain of rules in order. Each rule whose condition holds overwrites the running result rc and
' logs a history entry under its rule number, so the last matching rule decides the returned
' value. The entry methods bind a new BOMRule to the window, its ParentWrapping and its Grilleapp,
' and build a per-case WindowInfo object and a BOMLookupRoutineAttributes. They then either
' evaluate the rules inline or hand everything to sub-routine methods, which take rc in and return
' it updated. Lookup rules call SetLookupProperties, read a question answer from the Usage
' section, and resolve it through DataAccess.LookupAttribute, while custom conditions are
' evaluated once and cached on winProps.
Partial Public Class GeneratedScript_BillOfMaterials
Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


    ' Supports NonCS_VirtualWindow routine
    Private Function GetWindowInstructionValue_Case29_R66795(ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer, _
                                                             ByVal rc As String, _
                                                             ByVal oRule As BOMRule, _
                                                             ByVal winProps As WindowInfo_WNAIV29, _
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Receives the running result in rc and returns it, replacing it whenever a rule matches;
        ' if no condition holds, the incoming rc comes back unchanged. Rules run top to bottom, so
        ' a later match such as a paint colour lookup overrides an earlier base colour value.
        Dim sNewValue As String = String.Empty
        Dim sCalculatedValue As String = ""
        ' The following code calculates the instruction's value...

        'Interpretation #26
        'BOM#89 - Interior Color Default Value
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            ' Gives every series except 1 and 18 a starting value taken from the Base Color
            ' question's display name; later rules may replace it. This rule reads nothing through
            ' oRule, so no SetMainProperties call precedes it.
            sNewValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Base Color")
            rc = sNewValue
            AddHistoryLogEntryVirtualFunctionRule(53204, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Get Question Current Answer Display Name (Window)", _
                                                    New String() {"Base Color", "Base Color"})
        End If

        ' The same oRule object is reused for every rule, so its main properties are reset to this
        ' rule's number before its condition is evaluated; the 29 passed here matches the case
        ' number in the method name.
        oRule.SetMainProperties(68725, Nothing, 29, Nothing, Nothing, Nothing)
        ' Replaces the display name set above with a short code for two specific answers. Example:
        ' series 5 with answer "White #141" first gets the display name, then this rule sets rc to
        ' "W141".
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "White #141" Then
            sNewValue = "W141"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(68725, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "W141") ' White Epoxy (EKARS-646)
        End If
        oRule.SetMainProperties(68726, Nothing, 29, Nothing, Nothing, Nothing)
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "Cream White #137" Then
            sNewValue = "W137"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(68726, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "W137") ' Cream White Epoxy (EKARS-646)
        End If
        oRule.SetMainProperties(66796, Nothing, 29, Nothing, Nothing, Nothing)
        ' Series 18 always takes the interior aluminum display name. Series 1 takes it only when
        ' that answer is not "White #141"; the next rule covers the equal case, so for series 1
        ' exactly one of the two applies.
        If (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Main, "Base Color", "Interior Aluminum Base Color")) <> "White #141") OrElse winProps.iSeriesID = 18 Then
            sNewValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Interior Aluminum Base Color")
            rc = sNewValue
            AddHistoryLogEntryVirtualFunctionRule(66796, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Get Question Current Answer Display Name (Window)", _
                                                    New String() {"Base Color", "Interior Aluminum Base Color"})
        End If
        oRule.SetMainProperties(72648, Nothing, 29, Nothing, Nothing, Nothing)
        ' The complement of the series 1 branch above: series 1 with interior aluminum answer
        ' "White #141" gets the fixed code "W141" instead of the display name.
        If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Main, "Base Color", "Interior Aluminum Base Color")) = "White #141" Then
            sNewValue = "W141"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(72648, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "W141") ' White Epoxy (EKARS-646)
        End If

        'Interpretation #26
        'BOM#89 - Interior Color Default Value
        oRule.SetMainProperties(53208, Nothing, 29, Nothing, Nothing, Nothing)
        ' Paint answers override any base colour value set above, whatever the series. The answer
        ' is fetched twice; because of OrElse, the second fetch happens only when the first is not
        ' "Interior".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Interior" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' The second argument (89) matches the table key string passed to LookupAttribute
            ' below; if one is changed, the other must be changed with it.
            oRule.SetLookupProperties(69, 89, "Paint Interior Color")
            ' Reads the answer from the Usage section rather than Main, unlike the condition
            ' checks; the result is the key looked up in the table.
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Usage, "Color / Finish", "Interior Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "89")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(53208, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Interior Color") ' Find Interior Color if doesn't exsit to left see Assigmnt History for value.
        End If


        oRule.SetMainProperties(74418, Nothing, 29, Nothing, Nothing, Nothing)
        ' This condition and the previous paint condition compare the same answer against
        ' different literals, so at most one of the two final rules applies, and whichever does
        ' sets the returned value.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintColorAnswer, RuleSections.Usage, "Color / Finish", "Paint Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "88")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(74418, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Color") ' Find Color if doesn't exsit to left see Assigmnt History for value.
        End If
        ' The returned value is the result of the last rule that matched, or the rc passed in.
        Return rc
    End Function


    ''' <summary>
    ''' Entry point for case 898. It prepares the shared rule state and runs the rule routine only
    ''' for windows whose base product type text contains "sliding".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case898(ByVal SourceWindow As AWindow, _
                                                     ByVal AssemblyID As Integer, _
                                                     ByVal InstructionID As Integer) As String

        ' Declare variables needed for rule operations
        Dim win As AWindow = SourceWindow
        ' Initialised to Nothing and then filled from the window, so oRule always receives the
        ' window's own wrapping and grille objects.
        Dim wrp As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes

        ' Set up general environment variables
        Dim rc As String = String.Empty


        ' The window's parent wrapping and grille are attached to oRule so that rule variable
        ' evaluation has the whole window context.
        wrp = win.ParentWrapping
        ga = win.Grilleapp


        oRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = wrp
        oRule.GrilleApp = ga

        ' Created fresh on each call, so cached custom condition flags on it last only for this
        ' one evaluation.
        Dim winProps As WindowInfo_WNAIV898 = New WindowInfo_WNAIV898(win)

        ' Built from SourceWindow, the same object as win, and passed to the custom conditions and
        ' lookups in the sub-routines.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The routine itself is applicable for the specified window...
        If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ' Virtual Window routines only calculate window's values... parts cannot be added so an exit is not necessary
            rc = GetWindowInstructionValue_Case898_R70718(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        ' The null or empty check runs before IndexOf, so a missing type text simply fails the
        ' test. Example: "Horizontal Sliding" matches case-insensitively, while any type without
        ' "sliding" returns an empty string.
        Return rc
    End Function


    ''' <summary>
    ''' Chooses between two sub-routines with one custom condition: when it holds, R70719 (lookups
    ''' labelled FR) runs, otherwise R70725 (lookups labelled EN) runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case898_R70718(ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer, _
                                                             ByVal rc As String, _
                                                             ByVal oRule As BOMRule, _
                                                             ByVal winProps As WindowInfo_WNAIV898, _
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' The following code calculates the instruction's value...
        ' First code block assigns the value...
        If winProps.CFNotSet_AcI805Cfr Then
            ' The condition is evaluated lazily, only while the not-set flag is true; clearing the
            ' flag caches the result on winProps for later checks.
            winProps.CF_AcI805Cfr = CustomCondition("AcI805Cfr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI805Cfr = False
        End If
        If winProps.CF_AcI805Cfr Then
            rc = GetWindowInstructionValue_Case898_R70719(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The second code block assigns the value...
        If winProps.CFNotSet_AcI805Cfr Then
            ' After the first block the flag is already false, so this repeat reuses the cached
            ' value without calling CustomCondition again. That makes the two blocks mutually
            ' exclusive, so exactly one sub-routine updates rc.
            winProps.CF_AcI805Cfr = CustomCondition("AcI805Cfr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI805Cfr = False
        End If
        If Not winProps.CF_AcI805Cfr Then
            rc = GetWindowInstructionValue_Case898_R70725(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Same rule order as the case 29 routine, but it produces text descriptions rather than short
    ''' codes, and it resolves series 1 and 18 through a lookup table.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case898_R70719(ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer, _
                                                             ByVal rc As String, _
                                                             ByVal oRule As BOMRule, _
                                                             ByVal winProps As WindowInfo_WNAIV898, _
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sNewValue As String = String.Empty
        Dim sCalculatedValue As String = ""
        ' The following code calculates the instruction's value...
        oRule.SetMainProperties(70713, Nothing, 898, Nothing, Nothing, Nothing)
        ' Only series other than 1 and 18 can match here; the answer text must equal the literal
        ' for the fixed description to be assigned.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "White #141" Then
            sNewValue = "Blanc #141"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(70713, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Blanc #141") ' White Epoxy (EKARS-646)
        End If

        oRule.SetMainProperties(70714, Nothing, 898, Nothing, Nothing, Nothing)
        ' Same pattern as the previous rule for the cream answer; if both rules matched, this
        ' later one would win, but one answer cannot equal both literals.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "Cream White #137" Then
            sNewValue = "Blanc-Crème #137"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(70714, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Blanc-Crème #137") ' Cream White Epoxy (EKARS-646)
        End If

        oRule.SetMainProperties(70715, Nothing, 898, Nothing, Nothing, Nothing)
        ' Unlike case 29, series 1 and 18 always use the lookup here, whatever the interior
        ' aluminum answer, so no fixed value is assigned for them.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            ' Lookup table key 517 is repeated as the string passed to LookupAttribute below and
            ' must stay in step with it.
            oRule.SetLookupProperties(426, 517, "Frame Aluminum Interior Color Desc (FR)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Usage, "Base Color", "Interior Aluminum Base Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "517")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70715, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Frame Aluminum Interior Color Desc (FR)")
        End If

        ' Interpretation #26
        ' BOM#89 - Interior Color Default Value
        oRule.SetMainProperties(70716, Nothing, 898, Nothing, Nothing, Nothing)
        ' As in the other routines, paint answers come last and so override the base colour result
        ' for every series.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Interior" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            oRule.SetLookupProperties(424, 515, "Paint Interior Color Desc (FR)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Usage, "Color / Finish", "Interior Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "515")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70716, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Interior Color Desc (FR)") ' Find Interior Color if doesn't exsit to left see Assigmnt History for value.
        End If

        oRule.SetMainProperties(70717, Nothing, 898, Nothing, Nothing, Nothing)
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' Applies only when the paint answer is the "Same" option, which excludes the previous
            ' rule. Table 521 is keyed by the Paint Color answer from the Usage section.
            oRule.SetLookupProperties(430, 521, "Paint Color Desc (FR)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Usage, "Color / Finish", "Paint Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "521")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70717, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Color Desc (FR)") ' Find Color if doesn't exsit to left see Assigmnt History for value.
        End If

        ' Returns the last matching rule's value, or the rc received from R70718.
        Return rc
    End Function


    ''' <summary>
    ''' Mirrors R70719 rule for rule with the EN-labelled tables (519, 514, 520) and English fixed
    ''' strings; a change to one routine usually needs the matching change in the other.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case898_R70725(ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer, _
                                                             ByVal rc As String, _
                                                             ByVal oRule As BOMRule, _
                                                             ByVal winProps As WindowInfo_WNAIV898, _
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sNewValue As String = String.Empty
        Dim sCalculatedValue As String = ""
        ' The following code calculates the instruction's value...
        oRule.SetMainProperties(70720, Nothing, 898, Nothing, Nothing, Nothing)
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "White #141" Then
            ' The assigned description happens to equal the answer text it was matched on.
            sNewValue = "White #141"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(70720, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "White #141") ' White Epoxy (EKARS-646)
        End If

        oRule.SetMainProperties(70721, Nothing, 898, Nothing, Nothing, Nothing)
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "Cream White #137" Then
            ' The output "Cream-White #137" is hyphenated, while the matched answer "Cream White
            ' #137" is not; only the literal in the condition affects matching.
            sNewValue = "Cream-White #137"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(70721, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Cream-White #137") ' Cream White Epoxy (EKARS-646)
        End If

        oRule.SetMainProperties(70722, Nothing, 898, Nothing, Nothing, Nothing)
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            ' Table key 519 must match the string passed to LookupAttribute below.
            oRule.SetLookupProperties(428, 519, "Frame Aluminum Interior Color Desc (EN)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Usage, "Base Color", "Interior Aluminum Base Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "519")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70722, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Frame Aluminum Interior Color Desc (EN)")
        End If

        oRule.SetMainProperties(70723, Nothing, 898, Nothing, Nothing, Nothing)
        ' Overrides the series and base colour results with the interior paint description when
        ' interior painting applies.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Interior" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            oRule.SetLookupProperties(423, 514, "Paint Interior Color Desc (EN)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Usage, "Color / Finish", "Interior Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "514")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70723, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Interior Color Desc (EN)") ' Find Interior Color if doesn't exsit to left see Assigmnt History for value.
        End If
        oRule.SetMainProperties(70724, Nothing, 898, Nothing, Nothing, Nothing)
        ' Excludes the previous rule, since the same answer cannot equal both literals.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.Main, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            oRule.SetLookupProperties(429, 520, "Paint Color Desc (EN)")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Usage, "Color / Finish", "Paint Color"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "520")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(70724, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Paint Color Desc (EN)") ' Find Color if doesn't exsit to left see Assigmnt History for value.
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Entry point for case 232. Its rules run inline, with no applicability check, apart from one
    ''' sub-routine limited to certain assembly IDs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case232(ByVal SourceWindow As AWindow, _
                                                     ByVal AssemblyID As Integer, _
                                                     ByVal InstructionID As Integer) As String


        ' Declare variables needed for rule operations
        Dim win As AWindow = SourceWindow
        Dim wrp As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes

        ' Set up general environment variables
        Dim rc As String = String.Empty


        wrp = win.ParentWrapping
        ga = win.Grilleapp

        oRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = wrp
        oRule.GrilleApp = ga

        Dim sNewValue As String = String.Empty
        Dim sCalculatedValue As String = ""
        ' The rule scratch variables are declared here because this method evaluates its rules
        ' directly instead of delegating them.
        Dim winProps As WindowInfo_WNAIV232 = New WindowInfo_WNAIV232(win)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(7380, Nothing, 232, Nothing, Nothing, Nothing)
        ' The condition is a constant True, so the interior frame material lookup always runs and
        ' gives every window a starting value.
        If True Then
            oRule.SetLookupProperties(71, 91, "Frame Material Interior")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Usage, "Frame", "Interior Frame Material"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "91")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(7380, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Frame Material Interior")
        End If
        oRule.SetMainProperties(79833, Nothing, 232, Nothing, Nothing, Nothing)
        ' Testing iPType first means CustomCondition runs only for RotoVinyl windows; its result
        ' is cached through the not-set flag and read by the next If.
        If winProps.iPType = ProductTypes.RotoVinyl AndAlso winProps.CFNotSet_HasOutswingMainWindow Then
            winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasOutswingMainWindow = False
        End If
        If winProps.iPType = ProductTypes.RotoVinyl AndAlso winProps.CF_HasOutswingMainWindow Then
            ' Replaces the interior value with the exterior frame material lookup (table 90) for
            ' RotoVinyl windows whose custom condition holds.
            oRule.SetLookupProperties(70, 90, "Frame Material Exterior ")
            sCalculatedValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Usage, "Frame", "Exterior Frame Material"))
            sNewValue = DataAccess.LookupAttribute(sCalculatedValue, String.Empty, String.Empty, "90")
            rc = sNewValue
            AddHistoryLogEntryLookupTableRule(79833, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "Frame Material Exterior ")
        End If
        ' Only these six assembly IDs run the extra sub-routine. It receives the current rc and
        ' its result becomes the new running value.
        If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
            rc = GetWindowInstructionValue_Case232_R66005(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Every RotoVinyl window is set to "PVC" here, overwriting the lookups and the sub-routine
        ' result above. No oRule read happens, so SetMainProperties is not called first.
        If winProps.iPType = ProductTypes.RotoVinyl Then
            sNewValue = "PVC"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(49765, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "PVC") ' Extruded Vinyl
        End If
        oRule.SetMainProperties(53906, Nothing, 232, Nothing, Nothing, Nothing)
        ' For RotoVinyl this assigns the same "PVC" already set above, so it changes only the
        ' history log, which gains a second entry.
        If winProps.iPType = ProductTypes.RotoVinyl AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_TransomFrameMaterialAnswer, RuleSections.Main, "Frame", "Transom Frame Material")) = "Welded PVC" Then
            sNewValue = "PVC"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(53906, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "PVC") ' Extruded Vinyl
        End If
        oRule.SetMainProperties(49766, Nothing, 232, Nothing, Nothing, Nothing)
        ' Last rule, so for RotoVinyl with interior answer "Wood Inside" the result is "WD",
        ' otherwise "PVC".
        If winProps.iPType = ProductTypes.RotoVinyl AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Main, "Frame", "Interior Frame Material")) = "Wood Inside" Then
            sNewValue = "WD"
            rc = sNewValue
            AddHistoryLogEntryStandardValueRule(49766, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assignment_heading, BomHistoryTargets.Any, "WD")
        End If

        ' Trace: a non-RotoVinyl window on assembly 29 returns the R66005 result built on the
        ' interior lookup; on assembly 30 it returns the interior lookup value itself.
        Return rc
    End Function


End Class
