' Builds part-number substitution strings for window bill-of-materials lookups. It appends short
' code tokens to a running string, choosing them from the assembly ID, the window's series ID, the
' hardware lock-type answer and a custom condition. Each helper takes the string built so far as
' rc, appends tokens in a fixed order, records every append through a history-log call carrying a
' rule number, and returns the extended string, so callers must keep the returned value. The case
' 285 helpers pass the same BOMRule and WindowInfo_WNPC285 down the chain, and the window info
' caches one custom condition result, so the shown code evaluates it at most once per window info
' object. Case 295 builds the rule context from a window and hands off to exactly one
' series-specific helper, and the conditional import picks the namespace according to compilation
' symbols.
#If PARADIGMPLUS OrElse TRIAL Then
Imports WeltaRia
#Else
Imports PK1
#End If
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Appends tokens for assemblies 130, 131 and 132 in this order: #WM, P, 1, 2, WP, LP, S or H,
    ''' M or F, the custom value, R, then any -H3 from the series 23/24 chain. Trace for assembly
    ''' 132, series 24, lock type Mortise One Point and a true custom condition: P, 2, LP, S and F
    ''' are skipped, while 1, WP, H, M, the custom value and R are appended. The chain then adds
    ''' -H3, giving the incoming text followed by 1WPHM, the custom value, then R-H3.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R86433(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim bDo As Boolean
        ' Taken together, these two tests give #WM to assembly 130 on every series except 19, and
        ' never to any other assembly. No rule-variable lookup is made here, so the rule context
        ' is not set first.
        bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID <> 19)
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 24)
        If bDo Then

            rv = "#WM"
            rc &= rv
            ' The history entry receives rc after the append, along with the rule number and the
            ' literal token, so the log records the string as it stands once this rule has
            ' applied.
            AddHistoryLogEntryStandardValueRule(86443, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "#WM")
        End If

        ' Each block that reads the lock-type answer through CSRuleVariableValue first passes its
        ' own rule number to oRule, the same number used in that block's history entry. Blocks
        ' that test only AssemblyID or the series skip this call.
        oRule.SetMainProperties(86431, 0, 0, 285, 0, 0)
        ' P goes to assembly 131, to assembly 132 whose lock type is neither mortise option, and
        ' to assembly 130 on series 19.
        bDo = (AssemblyID = 131)
        If Not bDo Then
            bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise One Point")
            ' Runs only when the previous test held, so together they require assembly 132 and a
            ' lock type that is neither Mortise One Point nor Mortise Two Point. The answer is
            ' looked up again through a fresh RuleVariable.
            If bDo Then bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise Two Point")
        End If
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 19)
        If bDo Then

            rv = "P"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86431, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "P")
        End If


        oRule.SetMainProperties(86444, 0, 0, 285, 0, 0)
        ' For assembly 132 the P, 1 and 2 blocks exclude each other: Mortise One Point yields 1,
        ' Mortise Two Point yields 2, and any other answer yields P.
        bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
        If bDo Then

            rv = "1"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86444, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "1")
        End If


        oRule.SetMainProperties(86445, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bDo Then

            rv = "2"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86445, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "2")
        End If


        oRule.SetMainProperties(86446, 0, 0, 285, 0, 0)
        ' WP and LP split assembly 132 on the Lift & Slide Handle answer, so exactly one of them
        ' is appended for that assembly. WP also covers assembly 131 and assembly 130 on series
        ' 19.
        bDo = (AssemblyID = 131)
        If Not bDo Then bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Lift & Slide Handle")
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 19)
        If bDo Then

            rv = "WP"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86446, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "WP")
        End If


        oRule.SetMainProperties(86449, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bDo Then

            rv = "LP"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86449, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "LP")
        End If


        ' S and H split on series: series 19 or 24 get H and every other series gets S, so exactly
        ' one of the two is always appended. These blocks log under rule numbers that are never
        ' set on oRule.
        bDo = (winProps.iSeriesID <> 19)
        If bDo Then bDo = (winProps.iSeriesID <> 24)
        If bDo Then

            rv = "S"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86447, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "S")
        End If


        bDo = (winProps.iSeriesID = 19)
        If Not bDo Then bDo = (winProps.iSeriesID = 24)
        If bDo Then

            rv = "H"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86448, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "H")
        End If


        ' WinProps and winProps name the same parameter because Visual Basic identifiers ignore
        ' case. The custom condition is evaluated only while the not-set flag is true, and the
        ' flag is cleared right after storing the result, so later checks reuse the cached value
        ' instead of calling CustomCondition again.
        If (WinProps.CFNotSet_AcI631Cmo) Then
            WinProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            WinProps.CFNotSet_AcI631Cmo = False
        End If

        bDo = WinProps.CF_AcI631Cmo
        If bDo Then

            rv = "M"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86450, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "M")
        End If


        ' The flag was already cleared above, so this check reads the cached value. It keeps the F
        ' block correct on its own if the blocks are ever reordered.
        If (WinProps.CFNotSet_AcI631Cmo) Then
            WinProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            WinProps.CFNotSet_AcI631Cmo = False
        End If

        ' F is the negation of the same cached condition, so exactly one of M and F is appended.
        bDo = Not WinProps.CF_AcI631Cmo
        If bDo Then

            rv = "F"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86451, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "F")
        End If


        ' bDo is forced true, so the custom value is appended on every call, whatever string it
        ' returns. Its history entry goes through the custom-function variant, which is passed the
        ' function name rather than a literal token.
        bDo = True
        If bDo Then

            rv = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= rv
            AddHistoryLogEntryCustomFunctionRule(86452, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "GETCURRENTAINST804")
        End If


        ' R goes to every assembly 130, to assembly 132 with the Lift & Slide Handle answer, and
        ' to assemblies 131 or 132 on series 19 or 24.
        oRule.SetMainProperties(86453, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 130)
        If Not bDo Then bDo = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If Not bDo Then bDo = (AssemblyID = 131 AndAlso winProps.iSeriesID = 19)
        If Not bDo Then bDo = (AssemblyID = 132 AndAlso winProps.iSeriesID = 19)
        If Not bDo Then bDo = (AssemblyID = 131 AndAlso winProps.iSeriesID = 24)
        If Not bDo Then bDo = (AssemblyID = 132 AndAlso winProps.iSeriesID = 24)
        If bDo Then

            rv = "R"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86453, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "R")
        End If


        ' Series 23 and 24 continue into a nested rule chain that can append more text. It runs
        ' last, so its output ends the string, and its return value must replace rc.
        If WinProps.iSeriesID = 23 OrElse WinProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case285_R89830(AssemblyID, PartID, rc, oRule, WinProps, oAttributes)
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Gate for the -H3 rule: rc is forwarded to R89855 only when the lock type is Mortise One
    ''' Point or Mortise Two Point; otherwise it comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89830(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bDo As Boolean
        ' The rule context must be set before the lock-type lookups that follow.
        oRule.SetMainProperties(89855, 0, 0, 0, 0, 0)
        bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
        If Not bDo Then bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bDo Then

            rc = GetWindowPartIDValue_Case285_R89855(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Appends -H3 only for assembly 132 when the cached custom condition holds. For any other
    ''' assembly the condition is never consulted or evaluated.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89855(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim bDo As Boolean
        bDo = (AssemblyID = 132)

        If bDo Then

            ' When this is reached through R86433, the flag has already been cleared there and the
            ' stored result is reused. The check still lets this function evaluate the condition
            ' itself if the flag is set.
            If (WinProps.CFNotSet_AcI631Cmo) Then
                WinProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                WinProps.CFNotSet_AcI631Cmo = False
            End If

            bDo = WinProps.CF_AcI631Cmo
        End If

        If bDo Then

            rv = "-H3"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(89829, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "-H3")
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Counterpart of R86433 for assemblies 130, 131, 172 and 173, with the token order #WM, P, 1,
    ''' 2, WP, S or H, F, M, the custom value, R, L, then the series 23/24 -H3 chain. Here F and M
    ''' depend only on the assembly, not on the custom condition. A final Lift &amp; Slide Handle
    ''' rule for assembly 172 discards everything built and returns BV__.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68546(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim bDo As Boolean
        ' #WM goes to assembly 130 on any series except 19, and to every assembly 173.
        bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID <> 19)
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 24)
        If Not bDo Then bDo = (AssemblyID = 173)
        If bDo Then

            rv = "#WM"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86552, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "#WM")
        End If

        ' P goes to assembly 172 with a lock type that is neither mortise option, to assembly 131,
        ' and to assembly 130 on series 19. The second lock-type test runs only when the first
        ' held, and the 131 and 130 tests run only if the 172 test failed.
        oRule.SetMainProperties(86546, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise One Point")
        If bDo Then bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise Two Point")
        If Not bDo Then bDo = (AssemblyID = 131)
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 19)
        If bDo Then

            rv = "P"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86546, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "P")
        End If


        ' For assembly 172, 1 and 2 follow the mortise answer; any other 172 answer received P
        ' above.
        oRule.SetMainProperties(86549, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
        If bDo Then

            rv = "1"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86549, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "1")
        End If


        oRule.SetMainProperties(86550, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bDo Then

            rv = "2"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86550, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "2")
        End If


        ' WP here depends only on assembly and series, with no lock-type split, so assembly 172
        ' always gets WP.
        bDo = (AssemblyID = 172)
        If Not bDo Then bDo = (AssemblyID = 131)
        If Not bDo Then bDo = (AssemblyID = 130 AndAlso winProps.iSeriesID = 19)
        If bDo Then

            rv = "WP"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(86547, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "WP")
        End If


        ' Same S/H split on series as in R86433, but logged under different rule numbers.
        bDo = (winProps.iSeriesID <> 19)
        If bDo Then bDo = (winProps.iSeriesID <> 24)
        If bDo Then

            rv = "S"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68548, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "S")
        End If


        bDo = (winProps.iSeriesID = 19)
        If Not bDo Then bDo = (winProps.iSeriesID = 24)
        If bDo Then

            rv = "H"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68547, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "H")
        End If


        ' Assemblies 130 and 131 get F and assemblies 172 and 173 get M, so each of these four
        ' gets exactly one of the two; any other assembly gets neither.
        bDo = (AssemblyID = 131)
        If Not bDo Then bDo = (AssemblyID = 130)
        If bDo Then

            rv = "F"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68549, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "F")
        End If


        bDo = (AssemblyID = 172)
        If Not bDo Then bDo = (AssemblyID = 173)
        If bDo Then

            rv = "M"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68551, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "M")
        End If


        ' Forced true, so the custom value is appended on every call, as in R86433.
        bDo = True
        If bDo Then

            rv = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= rv
            AddHistoryLogEntryCustomFunctionRule(68552, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "GETCURRENTAINST804")
        End If


        ' R goes to every assembly 130, to assembly 172 on series 2, and to any assembly except
        ' 173 on series 19 or 24. For example, assembly 131 on series 24 gets R, while assembly
        ' 173 on series 24 does not but gets L below.
        bDo = (AssemblyID = 130)
        If Not bDo Then bDo = (AssemblyID = 172 AndAlso winProps.iSeriesID = 2)
        If Not bDo Then bDo = (AssemblyID <> 173 AndAlso winProps.iSeriesID = 19)
        If Not bDo Then bDo = (AssemblyID <> 173 AndAlso winProps.iSeriesID = 24)
        If bDo Then

            rv = "R"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68553, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "R")
        End If


        ' L is only for assembly 173, which the R rule above always excludes.
        bDo = (AssemblyID = 173)
        If bDo Then

            rv = "L"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(68554, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "L")
        End If


        ' Series 23/24 chain; it can append -H3 for assembly 172 with a mortise lock type.
        If WinProps.iSeriesID = 23 OrElse WinProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case285_R89833(AssemblyID, PartID, rc, oRule, WinProps, oAttributes)
        End If


        ' This must remain the last rule. For assembly 172 with the Lift & Slide Handle answer, rc
        ' is overwritten rather than appended, discarding the incoming text and every token added
        ' above, and the history entry uses ReplaceAll. Such a window first collects P, WP and
        ' other tokens, yet the function returns exactly BV__. Moving this block earlier would let
        ' later rules append to BV__.
        oRule.SetMainProperties(80432, 0, 0, 285, 0, 0)
        bDo = (AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bDo Then

            rv = "BV__"
            rc = rv
            AddHistoryLogEntryStandardValueRule(80432, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ReplaceAll, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "BV__")
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Same gate as R89830, forwarding to R89856 only for a Mortise One Point or Mortise Two Point
    ''' answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89833(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bDo As Boolean
        oRule.SetMainProperties(89856, 0, 0, 0, 0, 0)
        bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
        If Not bDo Then bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bDo Then

            rc = GetWindowPartIDValue_Case285_R89856(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Appends -H3 for assembly 172 with no further condition. When reached through R89833, the
    ''' lock-type check has already been made by the caller.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89856(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim bDo As Boolean
        bDo = (AssemblyID = 172)

        If bDo Then

            rv = "-H3"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(89832, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "-H3")
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Appends -23 only when DV20_CallHeightValue equals exactly 81; any other value returns rc
    ''' unchanged. No rule-variable lookup is made, so oRule is left as passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89746(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim bDo As Boolean
        bDo = (winProps.DV20_CallHeightValue = 81)

        If bDo Then

            rv = "-23"
            rc &= rv
            AddHistoryLogEntryStandardValueRule(89811, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.SubstitutePart, "-23")
        End If


        Return rc

    End Function


    ''' <summary>
    ''' Entry point for case 295. It starts from an empty string, builds a BOMRule holding the
    ''' source window, its parent wrapping and its grille app, wraps the window in
    ''' WindowInfo_WNPC295, then dispatches on series ID. The three series tests are disjoint and
    ''' together cover every series, so exactly one helper runs: one for series 1, one for series 21
    ''' through 24, and one for any other series.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim w As AWindow : w = SourceWindow
        Dim wr As MIREVELWrapping : wr = Nothing
        Dim oApp As AGrilleApp : oApp = Nothing
        Dim bDo As Boolean : bDo = False

        ' Add in all substitude strings
        wr = w.ParentWrapping
        oApp = w.Grilleapp

        ' Store current window in teh rule
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        ' Stores the window context on the rule object that is then passed to whichever helper
        ' runs.
        oRule.Window = w
        oRule.Wrapping = wr
        oRule.GrilleApp = oApp

        ' The series ID tested below is read from this object, which is also passed to the chosen
        ' helper.
        Dim winProps As New WindowInfo_WNPC295(w)

        ' This chain of inequalities is true only for series outside 1 and 21 through 24. For
        ' example, series 7 goes to R67015, while series 22 fails here and goes to R88429.
        bDo = (winProps.iSeriesID <> 1)
        If bDo Then bDo = (winProps.iSeriesID <> 21)
        If bDo Then bDo = (winProps.iSeriesID <> 22)
        If bDo Then bDo = (winProps.iSeriesID <> 23)
        If bDo Then bDo = (winProps.iSeriesID <> 24)
        If bDo Then

            ' Each helper receives and returns rc. Because rc is still empty at this point, the
            ' result is whatever the one chosen helper builds.
            rc = GetWindowPartIDValue_Case295_R67015(AssemblyID, PartID, rc, oRule, winProps)
        End If
        bDo = (winProps.iSeriesID = 1)
        If bDo Then

            rc = GetWindowPartIDValue_Case295_R67016(AssemblyID, PartID, rc, oRule, winProps)
        End If
        bDo = (winProps.iSeriesID = 21)
        If Not bDo Then bDo = (winProps.iSeriesID = 22)
        If Not bDo Then bDo = (winProps.iSeriesID = 23)
        If Not bDo Then bDo = (winProps.iSeriesID = 24)
        If bDo Then

            rc = GetWindowPartIDValue_Case295_R88429(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc

    End Function


End Class
