' Works out bill-of-materials instruction values for a window by running a fixed series of formula
' rules against its questionnaire answers. Each case function binds one BOMRule to the window, its
' parent wrapping and grille app, then for each rule calls SetMainProperties with that rule's
' number and compares the answer returned by CSRuleVariableValue against string literals. Every
' match overwrites the running result and logs a history entry, so a later matching rule wins over
' an earlier one. Case 854 maps the lock type to a short code, and for mortise locks hands that
' code to a helper that may append a style suffix based on lock colour. Case 867 chooses between
' INSTALLED and LOOSE.
Option Explicit On

Imports System
Imports WeltaRia
Imports System.Data.SqlClient
Imports ZALDETIA.DataLayerXT.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Auto-GeneratedRules"
#Region "Windows"
    ''' <summary>
    ''' Returns the lock-type code for instruction 854, or an empty string when no rule matches. For
    ''' example, with the answer "Mortise Two Point" and lock colour "Euro Brushed Chrome", rule
    ''' 70046 sets "Mortise 2PT", rule 81931 then matches, and the helper appends " EURO" to give
    ''' "Mortise 2PT EURO".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case854(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim Window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing

        ' SourceWindow must not be Nothing, because its members are read here without a check and
        ' would throw a NullReferenceException.
        wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' One rule object is reused for every rule in this method, so SetMainProperties has to be
        ' called with the current rule number before each evaluation that depends on it.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = Window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp

        Dim ruleResult As String = String.Empty
        Dim ruleBoolResult As Boolean
        ' The answers are read from this snapshot object, which is built once from the window and
        ' shared by every rule below and by the 81931 helper.
        Dim winProps As New WindowInfo_WNAIV854(Window)

        'Formula Rule: QV2_Hardware_LockType [Rule=70043]
        'If( QV2_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate", "STD")
        oRule.SetMainProperties(70043, , 854)
        ' A single answer value can equal at most one of the distinct literals in rules 70043 to
        ' 80467, so these independent If blocks pick a single code and their order does not
        ' matter.
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate"
        If ruleBoolResult = True Then
            ruleResult = "STD"
            returnValue = ruleResult
            ' The history entry records the rule number, the value now held, the assembly and
            ' instruction, and the literal that was assigned. It is written only when the rule
            ' matches.
            AddHistoryLogEntryStandardValueRule(70043, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "STD")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=70044]
        'If( QV2_Hardware_LockTypeAnswer = "Standard w/ "D" Backplate", "STD "D"")
        oRule.SetMainProperties(70044, , 854)
        ' The doubled quotes are Visual Basic escapes, so the text being compared is Standard w/
        ' "D" Backplate and the value assigned is STD "D".
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate"
        If ruleBoolResult = True Then
            ruleResult = "STD ""D"""
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70044, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "STD ""D""")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=70045]
        'If( QV2_Hardware_LockTypeAnswer = "Mortise One Point", "Mortise 1PT")
        oRule.SetMainProperties(70045, , 854)
        ' Only this rule and 70046 produce the values that the mortise branch at the end of the
        ' method goes on to extend.
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise One Point"
        If ruleBoolResult = True Then
            ruleResult = "Mortise 1PT"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70045, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "Mortise 1PT")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=70046]
        'If( QV2_Hardware_LockTypeAnswer = "Mortise Two Point", "Mortise 2PT")
        oRule.SetMainProperties(70046, , 854)
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise Two Point"
        If ruleBoolResult = True Then
            ruleResult = "Mortise 2PT"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70046, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "Mortise 2PT")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=70047]
        'If( QV2_Hardware_LockTypeAnswer = "Level 40 Handle w/ Regular Backplate", "L40")
        oRule.SetMainProperties(70047, , 854)
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate"
        If ruleBoolResult = True Then
            ruleResult = "L40"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70047, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "L40")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=70048]
        'If( QV2_Hardware_LockTypeAnswer = "Level 40 Handle w/ "D" Backplate", "L40 "D"")
        oRule.SetMainProperties(70048, , 854)
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate"
        If ruleBoolResult = True Then
            ruleResult = "L40 ""D"""
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70048, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "L40 ""D""")

        End If

        'Formula Rule: QV2_Hardware_LockType [Rule=80467]
        'If( QV2_Hardware_LockTypeAnswer = "Lift & Slide Handle", "LIFT & SLIDE")
        oRule.SetMainProperties(80467, , 854)
        ' A Lift & Slide answer does not satisfy the 81931 condition, so its code is returned
        ' without a suffix.
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Lift & Slide Handle"
        If ruleBoolResult = True Then
            ruleResult = "LIFT & SLIDE"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(80467, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "LIFT & SLIDE")

        End If

        'Formula Rule: QV2_Hardware_LockTypeHoles [Rule=81931]
        'If( InList( QV2_Hardware_LockTypeAnswer,"Mortise One Point","Mortise Two Point" ), Exec( "" ) )
        oRule.SetMainProperties(81931)
        ' The rule's InList check is written as two OrElse comparisons. It runs after the
        ' assignments above, so for a mortise answer returnValue already holds "Mortise 1PT" or
        ' "Mortise 2PT" when this branch is reached. SetMainProperties is called here with only
        ' the rule number.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise One Point") _
         OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            ' The helper's result replaces returnValue. If no colour rule matches, it returns the
            ' value unchanged.
            returnValue = GetWindowInstructionValue_Case854_R81931(AssemblyID, InstructionID, returnValue, oRule, winProps)
        End If
        'End of Explicit Windows Instruction

        Return returnValue

    End Function

    ''' <summary>
    ''' Appends a lock-style suffix to rc based on the lock colour answer. Because rc is passed
    ''' ByVal, the += steps build a new local string, and the caller only sees the change through
    ''' the return value. The Euro and Contemporary colour lists share no entries, so a single
    ''' colour answer adds at most one suffix.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case854_R81931(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV854) As String
        Dim subResult As String = String.Empty
        'Formula Rule: QV3_Hardware_LockTypeHoles Value Changed to populate CSSWRI
        'If( QV3_Hardware_LockColorAnswer = "Euro White Ext White Int" OR QV3_Hardware_LockColorAnswer = "Euro Black Ext White Int" OR QV3_Hardware_LockColorAnswer = "Euro Brown Ext White Int" OR QV3_Hardware_LockColorAnswer = "Euro Brass Plated" OR QV3_Hardware_LockColorAnswer = "Euro Brushed Chrome" OR QV3_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OR QV3_Hardware_LockColorAnswer = "Euro Satin Nickle", Concatenate(CSSWRI," EURO") )
        oRule.SetMainProperties(81929, , 854)
        ' Seven colour literals are tested in sequence. OrElse stops at the first match, so
        ' CSRuleVariableValue is called only as many times as it takes to reach that match.
        Dim ruleResult5 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Brass Plated" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Brushed Chrome" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Euro Satin Nickle"
        If ruleResult5 = True Then
            subResult = " EURO"
            rc += subResult
            ' This entry uses the Concatenate action. It logs the full new value, such as "Mortise
            ' 1PT EURO", together with the fragment that was appended.
            AddHistoryLogEntryStandardValueRule(81929, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, " EURO")

        End If

        'Formula Rule: QV3_Hardware_LockTypeHoles Value Changed to populate CSSWRI
        'If( QV3_Hardware_LockColorAnswer = "Contemporary White Ext White Int" OR QV3_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" OR QV3_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" OR QV3_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OR QV3_Hardware_LockColorAnswer = "Contemporary Satin Nickle", Concatenate(CSSWRI, " CONT") )
        oRule.SetMainProperties(81930, , 854)
        ' The same Boolean is reused for the Contemporary list. With the earlier example,
        ' "Contemporary Satin Nickle" turns "Mortise 1PT" into "Mortise 1PT CONT".
        ruleResult5 = CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LockColorAnswer, RuleSections.UnitSection, "Hardware", "Lock Color")) = "Contemporary Satin Nickle"
        If ruleResult5 = True Then
            subResult = " CONT"
            rc += subResult
            AddHistoryLogEntryStandardValueRule(81930, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, " CONT")

        End If

        'End of Explicit Windows Instruction

        Return rc

    End Function

    ''' <summary>
    ''' Returns the installation status for instruction 867. Rules 70220 and 70221 test the same
    ''' assembly condition, once plainly and once negated, so if the answer reads the same in both
    ''' checks, exactly one of them assigns a value. Rule 79855 runs last and can replace LOOSE with
    ''' INSTALLED for mortise locks. For example, an assembly answer other than the two listed, with
    ''' lock type "Mortise One Point", first becomes LOOSE and then INSTALLED.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case867(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim Window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing

        wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = Window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp

        Dim ruleResult As String = String.Empty
        Dim ruleBoolResult As Boolean
        ' This snapshot type supplies both the assembly answer and the QV4 lock-type answer used
        ' below.
        Dim winProps As New WindowInfo_WNAIV867(Window)

        'Formula Rule: QV2_UnitType_Assembly [Rule=70220]
        'If( QV2_UnitType_AssemblyAnswer = "Assembled" OR QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)", "INSTALLED")
        oRule.SetMainProperties(70220, , 867)
        ' Either of the two assembly answers leads to INSTALLED.
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.UnitSection, "Unit Type", "Assembly")) = "Assembled" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.UnitSection, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)"
        If ruleBoolResult = True Then
            ruleResult = "INSTALLED"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70220, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "INSTALLED")

        End If

        'Formula Rule: QV2_UnitType_Assembly [Rule=70221]
        'If( !( QV2_UnitType_AssemblyAnswer = "Assembled" OR QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" ), "LOOSE")
        oRule.SetMainProperties(70221, , 867)
        ' Not is applied to the whole OrElse expression, so this branch covers every other
        ' assembly answer, including an empty one.
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.UnitSection, "Unit Type", "Assembly")) = "Assembled" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.UnitSection, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)") Then
            ruleResult = "LOOSE"
            returnValue = ruleResult
            AddHistoryLogEntryStandardValueRule(70221, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "LOOSE")

        End If

        'Formula Rule: QV4_Hardware_LockType [Rule=79855]
        'If( QV4_Hardware_LockTypeAnswer = "Mortise One Point" OR QV4_Hardware_LockTypeAnswer = "Mortise Two Point", "INSTALLED")
        oRule.SetMainProperties(79855, , 867)
        ' The lock-type check is separate from the assembly result. Whenever it matches, it
        ' assigns INSTALLED, whatever the assembly rules produced before it.
        ruleBoolResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.UnitSection, "Hardware", "Lock Type")) = "Mortise Two Point"
        If ruleBoolResult = True Then
            ruleResult = "INSTALLED"
            returnValue = ruleResult
            ' A second history entry is logged with rule 79855, even when the value is already
            ' INSTALLED from rule 70220.
            AddHistoryLogEntryStandardValueRule(79855, returnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Sequence, "INSTALLED")

        End If

        'End of Explicit Windows Instruction

        Return returnValue

    End Function

#End Region

#End Region


End Class
