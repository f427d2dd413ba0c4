' Builds bill-of-materials instruction values for a window as strings, by running numbered rules
' against the question answers exposed by a per-window info object. Each rule first re-targets the
' shared BOMRule with SetMainProperties, then tests answers through CSRuleVariableValue, and on a
' match either appends a fragment to rc or replaces rc, logging a history entry with the rule
' number, the new rc and the action. The R-numbered helpers take rc by value and hand the updated
' string back, so callers must assign their return value. GetWindowInstructionValue_Case858 builds
' the rule context, runs its rules in a fixed order where later matches overwrite earlier ones,
' and delegates some branches to further helpers.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Generated Functions"

    ''' <summary>
    ''' Runs rules 69978 and 69979 in order and appends "BR" and then "BK" to the incoming rc when
    ''' their colour tests match. Each rule accepts either the exterior colour answer or the paint
    ''' colour answer. Both rules can fire in one call, for example exterior "A-19 gentek commercial
    ''' brown" with paint "A-23 gentek black", so an incoming "X" becomes "XBR" and then "XBRBK".
    ''' When neither rule matches, rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R69986(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' sResult only holds the fragment for the rule that just matched; the value that is
        ' returned is rc.
        Dim sResult As String = String.Empty
        'Determine the rule to execute
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69978, 0, 847, 0, 0, 0)

        ' The exterior colour answer is tested first, and the paint colour answer below is checked
        ' only if that test failed, which gives an OR across the two questions.
        Dim bExecuteRule As Boolean = False
        'Add the conditions to the rule
        bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")

        ' An empty or unanswered paint colour cannot match, because the comparison is an exact
        ' string equality.
        If Not bExecuteRule Then
            bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        End If


        ' bAppendValue mirrors bExecuteRule one to one and is kept separate so that the match test
        ' and the append step stay distinct.
        Dim bAppendValue As Boolean = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "BR"
            ' rc is ByVal, so this concatenation is visible to the caller only through the Return
            ' at the end.
            rc = String.Concat(rc, sResult)
            ' Logs an Append on the Value target with the rule number, the rc after the append and
            ' the appended fragment; the two -1 arguments are passed unchanged by every rule in
            ' this class.
            AddHistoryLogEntryStandardValueRule(69978, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BR")
        End If
        'Determine the rule to execute
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69979, 0, 847, 0, 0, 0)

        ' Reset before the next rule so that a match from rule 69978 cannot carry over into 69979.
        bExecuteRule = False
        'Add the conditions to the rule
        bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black")

        If Not bExecuteRule Then
            bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        End If


        bAppendValue = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "BK"
            rc = String.Concat(rc, sResult)
            AddHistoryLogEntryStandardValueRule(69979, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BK")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends at most one colour fragment to rc, choosing among "WH", "CW", "BR" and "BK" (rules
    ''' 69981, 69982, 69983 and 69987). Series 19 and 24 are judged on the exterior aluminum base
    ''' colour answer, and every other series on the base colour answer. Example: series 24 with
    ''' "Slate (A33)" appends "WH", and series 5 with "White #141" also appends "WH". Each rule
    ''' tests the same question against different literals, so only one fragment is added as long as
    ''' the answer does not change between calls.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R69988(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        'Determine the rule to execute
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69981, 0, 847, 0, 0, 0)

        ' Later rules in this method reuse this flag and reset it first.
        Dim bExecuteRule As Boolean = False
        'Add the conditions to the rule
        bExecuteRule = Not (winProps.iSeriesID = 19)
        ' The first clause excludes series 19 and 24. Because AndAlso short-circuits, the base
        ' colour answer is never read for those series.
        bExecuteRule = bExecuteRule AndAlso Not (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141")

        ' The remaining branches pair a series with an accepted literal. They are ORed, so their
        ' order only decides which test stops the evaluation, not the outcome.
        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized")
        End If


        ' Mirrors the match flag, as in the other rules, before the append.
        Dim bAppendValue As Boolean = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "WH"
            rc = String.Concat(rc, sResult)
            AddHistoryLogEntryStandardValueRule(69981, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "WH")
        End If
        'Determine the rule to execute
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69982, 0, 847, 0, 0, 0)

        bExecuteRule = False
        'Add the conditions to the rule
        bExecuteRule = Not (winProps.iSeriesID = 19)
        ' The base colour question expects "Cream White #137", while series 19 and 24 below expect
        ' "White #137 (Cream)" on the aluminum question, and each literal has to match its
        ' question exactly.
        bExecuteRule = bExecuteRule AndAlso Not (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137")

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        End If


        bAppendValue = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "CW"
            rc = String.Concat(rc, sResult)
            AddHistoryLogEntryStandardValueRule(69982, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CW")
        End If
        'Determine the rule to execute
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69983, 0, 847, 0, 0, 0)

        ' This rule applies only to series 19 and 24. No base colour branch exists here, so other
        ' series never receive "BR" from this method.
        bExecuteRule = False
        'Add the conditions to the rule
        bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")
        End If

        ' "Commercial Brown (K-7390)" is accepted only for series 24, and series 19 with that
        ' answer appends nothing here.
        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
        End If


        bAppendValue = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "BR"
            rc = String.Concat(rc, sResult)
            AddHistoryLogEntryStandardValueRule(69983, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BR")
        End If
        'Determine the rule to execute
        'If the Exterior Aluminum Base Color Is Black A23 Or Black - K-90421 then
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(69987, 0, 847, 0, 0, 0)

        ' As with the brown rule, "Black (K-90421)" counts only for series 24, while "Black (A23)"
        ' counts for both series.
        bExecuteRule = False
        'Add the conditions to the rule
        bExecuteRule = (winProps.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)")

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)")
        End If

        If Not bExecuteRule Then
            bExecuteRule = (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")
        End If


        bAppendValue = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "BK"
            rc = String.Concat(rc, sResult)
            AddHistoryLogEntryStandardValueRule(69987, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BK")
        End If
        ' Returns the incoming rc with at most one fragment appended, or rc unchanged when no
        ' colour matched.
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to a hardware code chosen from the lock colour answer. It replaces rc instead of
    ''' appending to it, so a match throws away whatever the caller passed in. The two rules test
    ''' the same answer against different literals, so at most one of them matches. When neither
    ''' matches, rc is returned untouched.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R80469(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sResult As String = String.Empty
        'Determine the rule to execute
        'If Hardware - Lock Color = Lift and Slide Brushed Chrome then
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(90253, 0, 847, 0, 0, 0)

        ' The comparison is exact, so only the literal "Lift and Slide Brushed Chrome" selects the
        ' first code.
        Dim bExecuteRule As Boolean = False
        'Add the conditions to the rule
        bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV13_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Lift and Slide Brushed Chrome")

        Dim bAppendValue As Boolean = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        If bAppendValue Then
            sResult = "B-L&SANHFB"
            ' Plain assignment rather than String.Concat, which is why the history entry below
            ' records Replace instead of Append.
            rc = sResult
            AddHistoryLogEntryStandardValueRule(90253, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "B-L&SANHFB")
        End If
        'Determine the rule to execute
        'If Hardware - Lock Color = Lift and Slide Black then
        'Set ruleName, rowId, lookupRoutine, sectionId
        oRule.SetMainProperties(90254, 0, 847, 0, 0, 0)

        ' Cleared before rule 90254 so that the result of rule 90253 does not leak into it.
        bExecuteRule = False
        'Add the conditions to the rule
        bExecuteRule = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV13_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Lift and Slide Black")

        bAppendValue = False

        If bExecuteRule Then
            bAppendValue = True
        End If


        ' If 90253 already replaced rc, a match here would overwrite it again. The differing
        ' literals keep that from happening with a single answer.
        If bAppendValue Then
            sResult = "B-L&SBKHFB"
            rc = sResult
            AddHistoryLogEntryStandardValueRule(90254, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "B-L&SBKHFB")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 858. It wraps the source window, its parent wrapping and its grille app
    ''' into one BOMRule, builds the window info and the lookup attributes once, and then runs the
    ''' rules in a fixed order. Every rule that matches replaces rc, so the last matching rule
    ''' decides the result. Example: a lock colour of "Brass" on series 18 first sets "LAITON", and
    ''' rc is then handed to the series-18 helper. With no match, rc stays empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case858(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Starts empty, so the result is an empty string unless some rule or helper sets it.
        Dim rc As String = String.Empty
        Dim cge As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim rule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        ' oWindow is the same object as SourceWindow, and the wrapping and grille app are read
        ' from it once and reused for every rule below.
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' This single rule object is shared by every rule and helper call in the method. Each step
        ' re-targets it with SetMainProperties instead of creating a new one.
        rule = New NonCS_BillOfMaterials.BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrilleApp

        Dim bAppendValue As Boolean

        ' Holds the colour chosen by the replacing rules before it is copied into rc.
        Dim BOM_Color As String = String.Empty

        'Get a new instance of the class for all of the window properties
        Dim window As New WindowInfo_WNAIV858(oWindow)

        'Get the new Attributes for this window
        cge = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Rules 83487 and 83489 pass 0 as the third argument, while the direct rules below pass
        ' 858.
        rule.SetMainProperties(83487, 0, 0, 0, 0, 0)
        ' Only the exact answer "Yes" sends the work to the 83487 helper, and the helper's return
        ' value becomes rc.
        bAppendValue = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, window.QV2_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes"
        If bAppendValue = True Then
            rc = GetWindowInstructionValue_Case858_R83487(AssemblyID, InstructionID, rc, rule, window, cge)
        End If

        rule.SetMainProperties(83489, 0, 0, 0, 0, 0)
        ' In Visual Basic, Not binds more loosely than "=", so this is the exact complement of the
        ' test above. For any answer exactly one of the 83487 and 83489 helpers runs.
        bAppendValue = Not CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, window.QV2_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes"
        If bAppendValue = True Then
            rc = GetWindowInstructionValue_Case858_R83489(AssemblyID, InstructionID, rc, rule, window, cge)
        End If

        ' Rule 83888 requires the "D" backplate lock type and the "Color Match" lock colour, on
        ' series 19 or 24.
        rule.SetMainProperties(83888, 0, 858, 0, 0, 0)
        bAppendValue = False
        ' Because AndAlso short-circuits, the hardware answers are not read for other series.
        bAppendValue = window.iSeriesID = 19 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Hardware_LockTypeAnswer", RuleVariableTypes.Question, window.QV5_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match"
        ' AndAlso binds tighter than OrElse, so this evaluates as the earlier result OR (series 24
        ' AND both answers). A true result from series 19 skips this test.
        bAppendValue = bAppendValue OrElse window.iSeriesID = 24 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Hardware_LockTypeAnswer", RuleVariableTypes.Question, window.QV5_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match"
        If bAppendValue = True Then
            ' Takes the value of the "Exterior Frame Color" instruction from the "Unit" assembly,
            ' using the attributes built for this window and assembly, and replaces whatever the
            ' earlier helper produced.
            BOM_Color = GetOtherAssemblyInstructionValue(cge, "Unit", "Exterior Frame Color")
            rc = BOM_Color
            ' Logged as a virtual function rule, recording the function name and both lookup
            ' arguments rather than a literal value.
            AddHistoryLogEntryVirtualFunctionRule(83888, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, _
                                                    NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Unit", "Exterior Frame Color"})

        End If

        ' Rules 70060 to 70063 map lock colour answers to fixed words. They all test one answer
        ' against disjoint literal sets, so at most one of them fires. When one fires, it
        ' overrides the value set by rule 83888.
        rule.SetMainProperties(70060, 0, 858, 0, 0, 0)
        ' Either "Brass" or "Euro Brass Plated" gives "LAITON". The match is exact, so any other
        ' spelling falls through.
        bAppendValue = (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brass")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brass Plated")
        If bAppendValue = True Then
            BOM_Color = "LAITON"
            rc = BOM_Color
            AddHistoryLogEntryStandardValueRule(70060, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, _
                             "LAITON")
        End If

        rule.SetMainProperties(70061, 0, 858, 0, 0, 0)
        ' Either "Brushed Chrome" or "Euro Brushed Chrome" gives "CHROME".
        bAppendValue = (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brushed Chrome")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brushed Chrome")
        If bAppendValue = True Then
            BOM_Color = "CHROME"
            rc = BOM_Color
            AddHistoryLogEntryStandardValueRule(70061, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, _
                             "CHROME")
        End If

        rule.SetMainProperties(70062, 0, 858, 0, 0, 0)
        ' Any of the three listed bronze answers gives "BRONZE".
        bAppendValue = (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Oil Rubbed Bronze")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze")
        If bAppendValue = True Then
            BOM_Color = "BRONZE"
            rc = BOM_Color
            AddHistoryLogEntryStandardValueRule(70062, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, _
                             "BRONZE")
        End If

        rule.SetMainProperties(70063, 0, 858, 0, 0, 0)
        ' The literals must match the stored answers character for character, including
        ' "Contemporary Satin Nickle" and "Euro Satin Nickle" exactly as written.
        bAppendValue = (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Satin Nickel")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle")
        bAppendValue = bAppendValue OrElse (CSRuleVariableValue(rule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Question, window.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Satin Nickle")
        If bAppendValue = True Then
            BOM_Color = "NICKEL"
            rc = BOM_Color
            AddHistoryLogEntryStandardValueRule(70063, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, _
                             "NICKEL")
        End If

        'If the window is classic series (Series ID 18)
        bAppendValue = window.iSeriesID = 18
        ' This check runs last, so the series-18 helper receives rc after all the replacing rules
        ' and its return value becomes the final result.
        If bAppendValue = True Then
            rc = GetWindowInstructionValue_Case858_R87422(AssemblyID, InstructionID, rc, rule, window, cge)
        End If

        ' Returns the value set by the last rule or helper that acted, or an empty string when
        ' none matched.
        Return rc

    End Function

#End Region

End Class
