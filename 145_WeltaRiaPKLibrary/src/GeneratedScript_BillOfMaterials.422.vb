' Builds a part-number string for window case 473 by running rule blocks that test the hardware
' lock type, the series ID, the call height, the assembly ID, the operating-panel answer and
' several cached custom conditions. Each function takes the current string as rc (ByVal), either
' appends a piece to it or replaces it outright, logs each change through
' AddHistoryLogEntryStandardValueRule, and returns the new string, so callers must assign the
' result back. Some functions only choose which nested function to call, and the whole chain
' shares one oRule object and one winProps object. winProps caches each custom condition the first
' time it is needed.
Option Strict Off
Option Explicit On


Imports WeltaRia.DataAccess.DB_Calls
Imports WeltaRia.DataAccess.DBAccess
Imports WeltaRia.Interface
Imports WeltaRia.Interface.Help
Imports WeltaRia.Interface.InjectionManager
Imports WeltaRia.PKLibrary.PKErrorHandling
Imports WeltaRia.Helpers

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends up to four pieces in a fixed order: a lock digit, the constant "PT-H", a series
    ''' digit, and an optional "-23" height suffix. For example, with rc empty, lock "Mortise One
    ''' Point", series 22 and call height 81, the result is "1" &amp; "PT-H" &amp; "3" &amp; "-23" =
    ''' "1PT-H3-23". With series 5 and lock "Mortise Two Point" it is "2PT-H2". With a lock type
    ''' outside all four mortise answers, no lock digit is added, giving e.g. "PT-H2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R86306(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Val As String = String.Empty

        ' oRule is set to this rule's number just before its lock-type lookups. The same object is
        ' set again before the next block, so each lookup runs under whatever settings the most
        ' recent call left.
        oRule.SetMainProperties(89907, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        ' The lock-type answer is read once for each compared string. The second read only happens
        ' when the first comparison fails.
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle")
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        End If
        ' The strings tested here and in rule 89908 do not overlap, so for a given answer at most
        ' one of the digits "1" or "2" is appended.
        If vBool = True Then
            Val = "1"
            rc = rc & Val
            ' The history entry receives the accumulated rc after the append, plus the piece that
            ' was added on its own.
            AddHistoryLogEntryStandardValueRule(89907, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "1")
        End If

        oRule.SetMainProperties(89908, 0, 0, 473, 0, 0)
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt")
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        End If
        If vBool = True Then
            Val = "2"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89908, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "2")
        End If

        ' The rule 89910 piece has no condition, so "PT-H" is always appended, after any lock
        ' digit and before the series digit.
        vBool = True

        If vBool = True Then
            Val = "PT-H"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89910, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "PT-H")
        End If


        ' With Option Strict Off, the Boolean (iSeriesID = 21) is widened to a number where True
        ' is -1 and False is 0. Comparing it to 0 therefore gives Not (iSeriesID = 21). For
        ' example, series 21 gives -1 = 0, which is False.
        vBool = (winProps.iSeriesID = 21) = 0
        Dim tempInt1 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 22) Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        ' Assigning the Integer back to vBool turns 1 into True and 0 into False. After the three
        ' steps, vBool is True only when the series is none of 21, 22, 23 or 24.
        vBool = tempInt1
        Dim tempInt2 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 23) Then
            tempInt2 = 0
        Else
            tempInt2 = 1
        End If
        vBool = tempInt2
        Dim tempInt3 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 24) Then
            tempInt3 = 0
        Else
            tempInt3 = 1
        End If
        vBool = tempInt3
        ' Series outside 21–24 get "2". The next block gives "3" to series inside that range, so
        ' exactly one series digit is always appended.
        If vBool = True Then
            Val = "2"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89911, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "2")
        End If


        ' This OrElse-style chain is the exact complement of the chain above: True when the series
        ' is 21, 22, 23 or 24.
        vBool = (winProps.iSeriesID = 21)
        If vBool = False Then
            vBool = (winProps.iSeriesID = 22)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 23)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 24)
        End If
        If vBool = True Then
            Val = "3"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89912, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "3")
        End If


        Dim tempInt4 As Integer
        ' tempInt4 through tempInt7 each test one series from 21–24 together with a call height
        ' equal to 81. The height is compared as a Single, so a value like 81.0001 does not match.
        ' Later checks run only while vBool is still False.
        If (winProps.iSeriesID <> 21) OrElse winProps.DV3_CallHeightValue <> CSng(81) Then
            tempInt4 = 0
        Else
            tempInt4 = 1
        End If
        vBool = tempInt4
        If vBool = False Then
            Dim tempInt5 As Integer
            If (winProps.iSeriesID <> 22) OrElse winProps.DV3_CallHeightValue <> CSng(81) Then
                tempInt5 = 0
            Else
                tempInt5 = 1
            End If
            vBool = tempInt5
        End If
        If vBool = False Then
            Dim tempInt6 As Integer
            If (winProps.iSeriesID <> 23) OrElse winProps.DV3_CallHeightValue <> CSng(81) Then
                tempInt6 = 0
            Else
                tempInt6 = 1
            End If
            vBool = tempInt6
        End If
        If vBool = False Then
            Dim tempInt7 As Integer
            If (winProps.iSeriesID <> 24) OrElse winProps.DV3_CallHeightValue <> CSng(81) Then
                tempInt7 = 0
            Else
                tempInt7 = 1
            End If
            vBool = tempInt7
        End If

        ' The "-23" suffix is added only for series 21–24 at height 81. For any other series the
        ' height is ignored here.
        If vBool = True Then
            Val = "-23"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89913, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "-23")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Splits on series ID, using the same two complementary tests as the rule 89911 and 89912
    ''' blocks. Series outside 21–24 go to R89917 ("SO-H2" path), and series 21–24 go to R89918
    ''' ("SM-H3" path). Exactly one of the two runs, and each adds to rc rather than replacing it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R86307(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim vBool As Boolean
        ' This uses the same Boolean-to-number trick as above: (iSeriesID = 21) = 0 is True only
        ' when the series is not 21.
        vBool = (winProps.iSeriesID = 21) = 0
        Dim tempInt1 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 22) Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        vBool = tempInt1
        Dim tempInt2 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 23) Then
            tempInt2 = 0
        Else
            tempInt2 = 1
        End If
        vBool = tempInt2
        Dim tempInt3 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 24) Then
            tempInt3 = 0
        Else
            tempInt3 = 1
        End If
        vBool = tempInt3
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R89917(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        vBool = (winProps.iSeriesID = 21)
        If vBool = False Then
            vBool = (winProps.iSeriesID = 22)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 23)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 24)
        End If
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R89918(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "SO-H2" under rule 89914 when the lock type is any of the four mortise answers.
    ''' Otherwise rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R89917(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        oRule.SetMainProperties(89914, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        ' The four comparisons are chained so the lookup stops at the first match. Each later read
        ' only happens after an earlier one fails.
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle")
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt")
        End If
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        End If
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        End If
        If vBool = True Then
            Val = "SO-H2"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89914, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "SO-H2")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Used for series 21–24. It appends "SM-H3" for any of the four mortise lock answers, and then
    ''' appends "-23" at call height 81 whatever the lock type. For example, with rc "X", lock
    ''' "Mortise Two Point" and height 81, it returns "XSM-H3-23". With a non-mortise lock at height
    ''' 81, it returns "X-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R89918(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        oRule.SetMainProperties(89916, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle")
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt")
        End If
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        End If
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        End If
        If vBool = True Then
            Val = "SM-H3"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89916, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "SM-H3")
        End If

        ' No SetMainProperties call is made before this block. It reads no rule variable, only
        ' winProps.
        vBool = (winProps.DV3_CallHeightValue = CSng(81))
        If vBool = True Then
            Val = "-23"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89919, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "-23")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Chooses between two replacement paths on the custom condition "AcI819Cms". If it is True,
    ''' R69003 runs; if it is False, R69005 runs. Afterwards, a True "StockPartEndsWith286|PPSF"
    ''' condition overrides whatever those paths produced.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R69002(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        ' Custom conditions are evaluated lazily and cached on winProps. The CFNotSet flag starts
        ' the evaluation, and clearing it makes later checks, in this function or in any other
        ' that shares winProps, reuse the stored result.
        If winProps.CFNotSet_AcI819Cms Then
            winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI819Cms = False
        End If
        Dim vBool As Boolean
        vBool = winProps.CF_AcI819Cms
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R69003(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' By this point the flag was cleared above, so this block reuses the cached value. That
        ' keeps the two branches consistent: exactly one of R69003 or R69005 runs, because R69003
        ' does not touch this condition.
        If winProps.CFNotSet_AcI819Cms Then
            winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI819Cms = False
        End If
        ' This branch is the negation of the one above.
        vBool = (winProps.CF_AcI819Cms = False)
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R69005(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' This is checked after both branches, so it wins. When the condition holds, rc becomes
        ' "RV__RFPFI" no matter what R69003 or R69005 returned.
        If winProps.CFNotSet_StockPartEndsWith286PPSF Then
            winProps.CF_StockPartEndsWith286PPSF = CustomCondition("StockPartEndsWith286|PPSF", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartEndsWith286PPSF = False
        End If
        vBool = winProps.CF_StockPartEndsWith286PPSF
        If vBool = True Then
            Val = "RV__RFPFI"
            ' This is a replacement rather than an append, which is why the history action is
            ' Replaced instead of Added.
            rc = Val
            AddHistoryLogEntryStandardValueRule(69024, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "RV__RFPFI")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc based on the cached "StockPartSartsWith286|R" condition. A False value gives
    ''' "SV__RFMRS" (rule 69000), and a True value gives "RV__RFPMU" (rule 69001). The two tests are
    ''' complements, so exactly one replacement always happens.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R69003(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        If winProps.CFNotSet_StockPartSartsWith286R Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        Dim vBool As Boolean
        vBool = (winProps.CF_StockPartSartsWith286R = False)
        If vBool = True Then
            Val = "SV__RFMRS"
            rc = Val
            AddHistoryLogEntryStandardValueRule(69000, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "SV__RFMRS")
        End If

        ' The flag is already cleared here, so the second test sees the same cached value as the
        ' first.
        If winProps.CFNotSet_StockPartSartsWith286R Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        vBool = winProps.CF_StockPartSartsWith286R
        If vBool = True Then
            Val = "RV__RFPMU"
            rc = Val
            AddHistoryLogEntryStandardValueRule(69001, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "RV__RFPMU")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Uses the cached conditions "AcI821Cfx" and "StockPartEndsWith286|PPSSFX". If either holds,
    ''' rc becomes "A---WFSDS-PVC" (rule 90227). If neither holds, R69007 decides the value. The two
    ''' branches are complements, so exactly one applies.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R69005(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        Dim vBool As Boolean
        ' PPSSFX is computed only when AcI821Cfx is False. When AcI821Cfx is True, that condition
        ' may never be evaluated in this call.
        vBool = winProps.CF_AcI821Cfx
        If vBool = False Then
            If winProps.CFNotSet_StockPartEndsWith286PPSSFX Then
                winProps.CF_StockPartEndsWith286PPSSFX = CustomCondition("StockPartEndsWith286|PPSSFX", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_StockPartEndsWith286PPSSFX = False
            End If
            vBool = winProps.CF_StockPartEndsWith286PPSSFX
        End If
        If vBool = True Then
            Val = "A---WFSDS-PVC"
            rc = Val
            AddHistoryLogEntryStandardValueRule(90227, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "A---WFSDS-PVC")
        End If

        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        ' In a VB assignment statement, the first = assigns and the second compares. So this sets
        ' vBool to Not CF_AcI821Cfx.
        vBool = winProps.CF_AcI821Cfx = False
        If vBool = True Then
            If winProps.CFNotSet_StockPartEndsWith286PPSSFX Then
                winProps.CF_StockPartEndsWith286PPSSFX = CustomCondition("StockPartEndsWith286|PPSSFX", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_StockPartEndsWith286PPSSFX = False
            End If
            vBool = (winProps.CF_StockPartEndsWith286PPSSFX = False)
        End If
        ' This is reached only when both conditions are False.
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R69007(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies three replacement rules in order, so later rules override earlier ones. Rule 69004
    ''' gives "RV__RFPMU" when the lock is neither "Mortise One Point" nor "Mortise Two Point". For
    ''' those two lock types, R89924 builds a mortise-specific value instead. Finally, for assembly
    ''' 130 with the right operating panel (3LITE) and one of those two locks, rule 79859 sets rc
    ''' back to "RV__RFPMU", overriding R89924's result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R69007(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        oRule.SetMainProperties(69004, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        ' This starts as "lock is not One Point". It is then combined as an AND with "lock is not
        ' Two Point" through the tempInt1 conversion. For example, "Prep for Mortise Handle"
        ' passes both tests and gets "RV__RFPMU".
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise One Point")
        Dim tempInt1 As Integer
        If vBool = False OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        vBool = tempInt1
        If vBool = True Then
            Val = "RV__RFPMU"
            rc = Val
            AddHistoryLogEntryStandardValueRule(69004, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "RV__RFPMU")
        End If

        ' This rule is set with 0 where the other blocks in this file pass 473.
        oRule.SetMainProperties(89924, 0, 0, 0, 0, 0)
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        If vBool = False Then
            vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        End If
        ' This is the complement of the rule 69004 test, so either rule 69004 or R89924 acts on
        ' rc, never both.
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R89924(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(79859, 0, 0, 473, 0, 0)
        Dim tempInt2 As Integer
        ' tempInt2 is 1 only for assembly 130 with the right operating panel (3LITE) answer.
        ' Otherwise the panel lookup is skipped once the assembly test fails.
        If (AssemblyID <> 130) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Easy_Window_Builder, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)") Then
            tempInt2 = 0
        Else
            tempInt2 = 1
        End If
        vBool = tempInt2
        Dim tempInt3 As Integer
        ' This adds "lock is Mortise One Point" to the assembly/panel test. If it fails, the block
        ' below repeats the assembly/panel test with "Mortise Two Point".
        If vBool = False OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise One Point") Then
            tempInt3 = 0
        Else
            tempInt3 = 1
        End If
        vBool = tempInt3
        If vBool = False Then
            Dim tempInt4 As Integer
            If (AssemblyID <> 130) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Easy_Window_Builder, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)") Then
                tempInt4 = 0
            Else
                tempInt4 = 1
            End If
            vBool = tempInt4
            Dim tempInt5 As Integer
            If vBool = False OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise Two Point") Then
                tempInt5 = 0
            Else
                tempInt5 = 1
            End If
            vBool = tempInt5
        End If
        ' This replaces rc even though R89924 may have just set a value. For assembly 130 with the
        ' 3LITE right panel, "RV__RFPMU" is the final result.
        If vBool = True Then
            Val = "RV__RFPMU"
            rc = Val
            AddHistoryLogEntryStandardValueRule(79859, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "RV__RFPMU")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Splits on series ID, using the same complementary tests as R86307. Series outside 21–24 go
    ''' to R89928 (the "PUPMU …-H2" values), and series 21–24 go to R89929 (the "RFPMU …-H3"
    ''' values).
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R89924(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim vBool As Boolean
        vBool = (winProps.iSeriesID = 21) = 0
        Dim tempInt1 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 22) Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        vBool = tempInt1
        Dim tempInt2 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 23) Then
            tempInt2 = 0
        Else
            tempInt2 = 1
        End If
        vBool = tempInt2
        Dim tempInt3 As Integer
        If vBool = False OrElse (winProps.iSeriesID = 24) Then
            tempInt3 = 0
        Else
            tempInt3 = 1
        End If
        vBool = tempInt3
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R89928(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        vBool = (winProps.iSeriesID = 21)
        If vBool = False Then
            vBool = (winProps.iSeriesID = 22)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 23)
        End If
        If vBool = False Then
            vBool = (winProps.iSeriesID = 24)
        End If
        If vBool = True Then
            rc = GetWindowPartIDValue_Case473_R89929(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc by lock type: "Mortise One Point" gives "AV__PUPMU1PT-H2", and "Mortise Two
    ''' Point" gives "AV__PUPMU2PT-H2". For assembly 173 with either lock, rule 89922 then
    ''' overwrites that with "AV__PUPMUSO-H2". For example, assembly 173 with a Two Point lock
    ''' returns "AV__PUPMUSO-H2", and assembly 50 with a One Point lock returns "AV__PUPMU1PT-H2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R89928(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        oRule.SetMainProperties(89920, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        If vBool = True Then
            Val = "AV__PUPMU1PT-H2"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89920, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__PUPMU1PT-H2")
        End If

        oRule.SetMainProperties(89921, 0, 0, 473, 0, 0)
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        If vBool = True Then
            Val = "AV__PUPMU2PT-H2"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89921, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__PUPMU2PT-H2")
        End If

        oRule.SetMainProperties(89922, 0, 0, 473, 0, 0)
        Dim tempInt1 As Integer
        ' The AssemblyID test comes first, so for any assembly other than 173 the lock type is not
        ' looked up again in this block.
        If (AssemblyID <> 173) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise Two Point") Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        vBool = tempInt1
        If vBool = False Then
            Dim tempInt2 As Integer
            If (AssemblyID <> 173) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise One Point") Then
                tempInt2 = 0
            Else
                tempInt2 = 1
            End If
            vBool = tempInt2
        End If
        ' This runs after the two lock-type rules, so for assembly 173 it overrides their result
        ' instead of adding to it.
        If vBool = True Then
            Val = "AV__PUPMUSO-H2"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89922, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__PUPMUSO-H2")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Does the same as R89928 but with "-H3" values: "AV__RFPMU1PT-H3" for One Point,
    ''' "AV__RFPMU2PT-H3" for Two Point, and "AV__RFPMUSM-H3" for assembly 173. It then appends
    ''' "-23" at call height 81.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case473_R89929(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC473, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Val As String = String.Empty
        oRule.SetMainProperties(89931, 0, 0, 473, 0, 0)
        Dim vBool As Boolean
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise One Point")
        If vBool = True Then
            Val = "AV__RFPMU1PT-H3"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89931, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__RFPMU1PT-H3")
        End If

        oRule.SetMainProperties(89926, 0, 0, 473, 0, 0)
        vBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) = "Mortise Two Point")
        If vBool = True Then
            Val = "AV__RFPMU2PT-H3"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89926, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__RFPMU2PT-H3")
        End If

        oRule.SetMainProperties(89927, 0, 0, 473, 0, 0)
        Dim tempInt1 As Integer
        If (AssemblyID <> 173) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise Two Point") Then
            tempInt1 = 0
        Else
            tempInt1 = 1
        End If
        vBool = tempInt1
        If vBool = False Then
            Dim tempInt2 As Integer
            If (AssemblyID <> 173) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Easy_Window_Builder, "Hardware", "Lock Type")) <> "Mortise One Point") Then
                tempInt2 = 0
            Else
                tempInt2 = 1
            End If
            vBool = tempInt2
        End If
        If vBool = True Then
            Val = "AV__RFPMUSM-H3"
            rc = Val
            AddHistoryLogEntryStandardValueRule(89927, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replaced, NonCS_BillOfMaterials.BomHistoryTargets.Part, "AV__RFPMUSM-H3")
        End If

        ' This is the only append in this function, so it applies to whichever replacement stood
        ' last. For example, assembly 173, lock "Mortise Two Point" and height 81 give
        ' "AV__RFPMUSM-H3" & "-23" = "AV__RFPMUSM-H3-23".
        vBool = (winProps.DV3_CallHeightValue = CSng(81))
        If vBool = True Then
            Val = "-23"
            rc = rc & Val
            AddHistoryLogEntryStandardValueRule(89933, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Part, "-23")
        End If

        Return rc
    End Function


End Class
