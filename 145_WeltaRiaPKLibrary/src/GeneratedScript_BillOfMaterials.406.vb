' Builds the part ID string for window case 501 by walking a tree of rule checks that append short
' color codes (such as WH, BR, BK or AN) to a running string. A router function picks a branch by
' the Paint answer, and each leaf function tests the window's answers and appends any codes that
' match. The running string is passed in by value as rc and handed back as the return value, so
' each caller must store what it gets back. Before each test, the shared oRule is set to the
' current rule number, and every appended code gets a history log entry under that same number.
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.Interface
Imports System.Data.SqlClient
Imports WeltaRia.PKLibrary.ExtensionMethods

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends a lock color code from the Lock Color answer. When the answer is "Color Match", the
    ''' code comes from the Paint answer and from the Exterior Color or Paint Color answer, which
    ''' are compared against the two gentek colors. The result is the incoming rc plus at most one
    ''' of WH, BR or BK.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87587(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' pvValue only holds the code just appended so it can be added to rc. The string itself
        ' builds up only in rc.
        Dim pvValue As String = String.Empty
        ' Points the shared rule at 87585 before its answers are read. The same number is used in
        ' the log entry below, so the test and its log entry belong to the same rule.
        oRule.SetMainProperties(87585, 0, 0, 501, 0, 0)
        ' In VB, AndAlso binds tighter than OrElse, so this reads as "Luma White" OR one of three
        ' "Color Match" branches joined by AND. A Color Match branch passes only when the paint
        ' color is neither A-19 nor A-23. Exterior paint and different-color paint check Exterior
        ' Color, while same-color paint checks Paint Color.
        If _
    CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma White" OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            ' For example, with rc "ABC", Lock Color "Color Match", Paint "Exterior" and Exterior
            ' Color "A-23 gentek black", this block is skipped, because the color is A-23. The BK
            ' block further down matches instead, and rc becomes "ABCBK".
            pvValue = "WH"
            rc += pvValue
            ' The log entry gets rc after the append, so it records the whole string so far and,
            ' as its last argument, the code just added.
            AddHistoryLogEntryStandardValueRule(87585, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "WH")
        End If
        ' Rule 87588 mirrors 87585 but requires the paint color to equal A-19 instead of excluding
        ' it. With the same Lock Color and Paint answers, WH and BR cannot both match.
        oRule.SetMainProperties(87588, 0, 0, 501, 0, 0)
        ' The same precedence applies: "Luma Brown" alone is enough, and otherwise "Color Match"
        ' needs a Paint answer together with A-19 in the color field that Paint answer selects.
        If _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Brown" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
            pvValue = "BR"
            rc += pvValue
            AddHistoryLogEntryStandardValueRule(87588, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "BR")
        End If
        ' Rule 87589 is the A-23 counterpart that gives BK. Across the three rules, a "Color
        ' Match" with the Paint answer "No", "Interior" or "Unanswered" matches nothing, so rc
        ' comes back unchanged.
        oRule.SetMainProperties(87589, 0, 0, 501, 0, 0)
        If _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Black" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
            pvValue = "BK"
            rc += pvValue
            AddHistoryLogEntryStandardValueRule(87589, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "BK")
        End If
        ' The caller must assign this return value, because rc was passed by value and the appends
        ' are not seen through the argument.
        Return rc
    End Function

    ''' <summary>
    ''' Routes on the Paint answer alone. "No", "Unanswered" and "Exterior" go to the interior
    ''' aluminum base color rules, and "Interior" and both "Yes" answers go to the door-type rules.
    ''' Because the two sets of answers do not overlap, at most one branch runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R84462(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Branching rules here pass 0 as the fourth argument, whereas the rules that append codes
        ' pass 501. The shared rule is re-pointed before every test, so what each test reads
        ' reflects its own rule number.
        oRule.SetMainProperties(87565, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Unanswered" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" Then
            ' The sub-rule gets the current rc and returns the extended string, which replaces rc
            ' here.
            rc = GetWindowPartIDValue_Case501_R87565(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(87570, 0, 0, 0, 0, 0)
        ' These three answers cover every Paint value that does not send the part to the base
        ' color path. Any other Paint value skips both branches and leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case501_R87570(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns rc with whatever the chosen branch appended, or the input unchanged if neither
        ' branch ran.
        Return rc
    End Function

    ''' <summary>
    ''' Maps the Interior Aluminum Base Color answer to a code. White gives WH, Commercial Brown
    ''' gives BR, Black gives BK and Clear Anodized gives AN. The four checks are independent If
    ''' blocks rather than ElseIf, but each compares the same answer with a different exact string,
    ''' so at most one code is appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87565(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim pvValue As String = String.Empty
        oRule.SetMainProperties(87566, 0, 0, 501, 0, 0)
        ' The match is an exact string equality that includes the text in parentheses. An answer
        ' worded any other way, or left unanswered, appends nothing.
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
            pvValue = "WH"
            rc += pvValue
            ' Logged under 87566, the same rule number set just above. The numbers in the
            ' SetMainProperties call and in the log call must be kept in step if either one is
            ' changed.
            AddHistoryLogEntryStandardValueRule(87566, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "WH")
        End If
        oRule.SetMainProperties(87567, 0, 0, 501, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            pvValue = "BR"
            rc += pvValue
            AddHistoryLogEntryStandardValueRule(87567, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "BR")
        End If
        oRule.SetMainProperties(87568, 0, 0, 501, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
            pvValue = "BK"
            rc += pvValue
            AddHistoryLogEntryStandardValueRule(87568, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "BK")
        End If
        oRule.SetMainProperties(87569, 0, 0, 501, 0, 0)
        ' Clear Anodized gives AN, which appears nowhere on the lock color path. For example, rc
        ' "X1" becomes "X1AN".
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" Then
            pvValue = "AN"
            rc += pvValue
            AddHistoryLogEntryStandardValueRule(87569, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, BomHistoryTargets.PartDetail, "AN")
        End If
        ' With no matching base color, rc is returned exactly as it came in.
        Return rc
    End Function

    ''' <summary>
    ''' Selects a further rule by the Complete Door answer. "Complete Door (2 Sets of Panel)" goes
    ''' to rule 87591, and "Half Door (1 Set of Panel)" goes to rule 87592. Any other answer leaves
    ''' rc as it is.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87570(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(87591, 0, 0, 0, 0, 0)
        ' Both tests read the same answer and compare it with different exact strings, so at most
        ' one of the two sub-rules extends rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
            rc = GetWindowPartIDValue_Case501_R87591(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' The shared rule is set to 87592 even when the first branch has already run, because each
        ' test is a separate If block and not an ElseIf.
        oRule.SetMainProperties(87592, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            rc = GetWindowPartIDValue_Case501_R87592(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Passes the possibly extended rc back to the router, which returns it to its own caller
        ' in turn.
        Return rc
    End Function

End Class
