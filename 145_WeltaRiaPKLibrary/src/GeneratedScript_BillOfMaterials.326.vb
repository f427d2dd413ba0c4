' Computes bill-of-materials instruction values for window hardware by running a chain of rules
' against a window's answers. The case 849, 850 and 848 routines each build a BOMRule bound to the
' window, its parent wrapping and its grille app. Each wraps the window's answers in a
' case-specific WindowInfo object, then runs its rules in a fixed order, and each rule either
' replaces the running result string, appends to it, or hands it to a helper. The Case846 helpers
' take the running value and the shared rule and answer objects from a caller and return the
' updated value rather than changing the caller's string. Every rule that fires writes a history
' log entry with its rule id and the value after the change, so the log follows the same order as
' the rules.
Imports System.Math
Imports System.Convert
Imports ZALDETIA.Language.VBasic
Imports ZALDETIA.Language
Imports System.Data.OleDb
Imports System.Enum
Imports Microsoft.Vbe.Interop
Imports System.Reflection
Imports System.Drawing

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case Routines"
#Region "Case 846"
    ''' <summary>
    ''' Picks a lock-finish prefix from the Lock Color answer. The two checks compare against
    ''' disjoint sets of literals, so for a stable answer at most one prefix applies, and if neither
    ''' matches the incoming rc is returned as given. Because rc is ByVal, the caller sees the
    ''' result only through the return value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case846_R87181(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV846) As String
        Dim lc As String = String.Empty
        ' Sets the rule id on oRule before the answer is read, so each CSRuleVariableValue call
        ' below receives oRule carrying 89250; the same step comes before each conditional rule in
        ' this file.
        oRule.SetMainProperties(89250, 0, 846, 0, 0, 0)
        ' True for six painted or matched lock colors such as "Black Ext White Int"; a new
        ' RuleVariable is built for each comparison, and OrElse stops at the first match.
        Dim bIsDone As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "White ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Black Ext Black Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Cream Ext Cream Int"
        If bIsDone Then
            lc = "S-"
            ' Replaces whatever value came in rather than appending to it, which is why the log
            ' action is AddToValue.
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(89250, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "S-")
        End If
        ' Second rule on the same answer: metal finishes such as "Satin Nickel" replace the value
        ' with "R-". Because it runs last, it would win if both sets ever matched.
        oRule.SetMainProperties(87183, 0, 846, 0, 0, 0)
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brass" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brushed Chrome" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Oil Rubbed Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Satin Nickel" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brushed Chrome" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brass Plated" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Satin Nickle"
        If bIsDone Then
            lc = "R-"
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(87183, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "R-")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' bIsDone is fixed at True, so the result is always "R-" whatever rc arrives with, and oRule
    ''' and winProps are not read. The log entry is recorded under rule id 87187.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case846_R87186(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV846) As String
        Dim lc As String = String.Empty
        Dim bIsDone As Boolean = True
        If bIsDone Then
            lc = "R-"
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(87187, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "R-")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Appends "-" to the incoming value when the exterior color and lock color fit one of the
    ''' listed pairings; otherwise rc is returned as given. Example: rc "S-" with Lock Color "Brown
    ''' Ext White Int" becomes "S--".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case846_R89260(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV846) As String
        Dim lc As String = String.Empty
        oRule.SetMainProperties(83413, 0, 846, 0, 0, 0)
        ' VB binds AndAlso tighter than OrElse, so this reads as (exterior "Commercial Brown
        ' (A19)" and lock "Color Match") or lock is one of the three Brown Ext White Int variants,
        ' or (exterior "Black (A23)" and lock "Color Match") or lock is one of the three Black Ext
        ' White Int variants. Only "Color Match" depends on the exterior color.
        Dim bIsDone As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Ans, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Ans, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Ans, winProps.QV4_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Black Ext White Int"
        If bIsDone Then
            lc = "-"
            ' Appends instead of replacing, so the logged action is AddRight and the logged value
            ' is the whole string after the append.
            rc &= lc
            Me.AddHistoryLogEntryStandardValueRule(83413, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddRight, BomHistoryTargets.LastLogEntry, "-")
        End If
        Return rc
    End Function
#End Region
#Region "Case 849"
    ''' <summary>
    ''' Builds the left-hand handle value. It starts from another instruction's value and may append
    ''' "--L". Later rules may then overwrite it, so the last matching replacement decides the
    ''' result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case849(ByVal SourceWindow As AWindow, _
        ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String

        'Past this point is a LookupRoutine, which means it should return a value.
        'If its value is a constant it should have been done in the static data compile.
        'If the value is dynamic, it will be done here.
        'Command(s) to execute for lookups are in this CASE statement
        'BillOfMaterialsRules HardwareInclude.grd
        'LookupRoutine
        Dim rc As String = String.Empty 'Holds the value until it is passed back
        Dim SrcWin As AWindow = SourceWindow
        Dim SrcWrap As MIREVELWrapping = Nothing
        Dim SrcGrille As AGrilleApp = Nothing
        ' SrcWin is dereferenced here, so SourceWindow must not be Nothing.
        SrcWrap = SrcWin.ParentWrapping
        SrcGrille = SrcWin.Grilleapp
        Dim lc As String = String.Empty
        Dim bIsDone As Boolean
        Dim oRule As New BOMRule()
        '*** Default Rule Info
        oRule.Window = SrcWin
        ' The window, wrapping and grille set on oRule travel with it into every
        ' CSRuleVariableValue call below.
        oRule.Wrapping = SrcWrap
        oRule.GrilleApp = SrcGrille
        ' winProps supplies the series id, base product type and lock type answers read by the
        ' rules; pt carries the window and assembly id for the cross-instruction lookup.
        Dim winProps As New WindowInfo_WNAIV849(SrcWin)
        Dim pt As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The first step always runs. It seeds rc with the value of the "Slider Hardware - Handle
        ' Model (Partial)" instruction of the current assembly, logged as virtual function rule
        ' 70013.
        bIsDone = True   '*** Initial mode setting
        If bIsDone Then
            lc = GetOtherAssemblyInstructionValue(pt, "Current Assembly", "Slider Hardware - Handle Model (Partial)")
            rc = lc
            Me.AddHistoryLogEntryVirtualFunctionRule(70013, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Hardware - Handle Model (Partial)")
        End If
        oRule.SetMainProperties(70015, 0, 849, 0, 0, 0)
        ' With AndAlso binding before OrElse, series 18 gets the suffix for "Standard w/ Regular
        ' Backplate" or "Level 40 Handle w/ "D" Backplate". Any other series gets it unless the
        ' lock type is one of the two Standard backplates. Example: series 18, Standard w/ Regular
        ' Backplate and seed "H1" give "H1--L".
        bIsDone = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" OrElse winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" OrElse winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Standard w/ Regular Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Standard w/ ""D"" Backplate"
        If bIsDone Then
            lc = "--L"
            rc &= lc
            Me.AddHistoryLogEntryStandardValueRule(70015, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddRight, BomHistoryTargets.LastLogEntry, "--L")
        End If
        oRule.SetMainProperties(80459, 0, 849, 0, 0, 0)
        ' Replaces rather than appends, so the seed and any suffix are discarded. Example: on a
        ' series other than 18, "Lift & Slide Handle" first gets "--L" from the rule above, then
        ' ends as "B-L&SANHFB".
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Lift & Slide Handle"
        If bIsDone Then
            lc = "B-L&SANHFB"
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(80459, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "B-L&SANHFB")
        End If
        ' This condition reads winProps directly rather than going through oRule, so no
        ' SetMainProperties call comes before it. It runs last, and for base product type A it
        ' overrides every earlier result with a single space, logged under 72510.
        bIsDone = winProps.iBasePType = ProductTypes.A
        If bIsDone Then
            lc = " "
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(72510, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, " ")
        End If
        '=========================END CASE 849==========================
        Return rc
    End Function
#End Region
#Region "Case 850"
    ''' <summary>
    ''' Builds the right-hand handle value, running case 849's rules in the same order with the same
    ''' conditions. It appends "--R" instead and logs under rule ids 70014, 70017, 80460 and 72511.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case850(ByVal SourceWindow As AWindow, _
            ByVal AssemblyID As Integer, _
            ByVal InstructionID As Integer) As String

        'Past this point is a LookupRoutine, which means it should return a value.
        'If its value is a constant it should have been done in the static data compile.
        'If the value is dynamic, it will be done here.
        'Command(s) to execute for lookups are in this CASE statement
        'BillOfMaterialsRules HardwareInclude.grd
        'LookupRoutine
        Dim rc As String = String.Empty 'Holds the value until it is passed back
        Dim SrcWin As AWindow = SourceWindow
        Dim SrcWrap As MIREVELWrapping = Nothing
        Dim SrcGrille As AGrilleApp = Nothing
        SrcWrap = SrcWin.ParentWrapping
        SrcGrille = SrcWin.Grilleapp
        Dim lc As String = String.Empty
        Dim bIsDone As Boolean
        Dim oRule As New BOMRule()
        '*** Default Rule Info
        oRule.Window = SrcWin
        oRule.Wrapping = SrcWrap
        oRule.GrilleApp = SrcGrille
        Dim winProps As New WindowInfo_WNAIV850(SrcWin)
        Dim pt As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        bIsDone = True   '*** Initial mode setting
        If bIsDone Then
            ' The seed comes from the same left/right-neutral instruction as case 849, so the two
            ' cases differ only in the suffix appended below.
            lc = GetOtherAssemblyInstructionValue(pt, "Current Assembly", "Slider Hardware - Handle Model (Partial)")
            rc = lc
            Me.AddHistoryLogEntryVirtualFunctionRule(70014, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Hardware - Handle Model (Partial)")
        End If
        oRule.SetMainProperties(70017, 0, 850, 0, 0, 0)
        ' Same grouping as case 849: series 18 needs one of the two listed lock types, and any
        ' other series needs a lock type that is neither Standard backplate.
        bIsDone = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" OrElse winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" OrElse winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Standard w/ Regular Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Standard w/ ""D"" Backplate"
        If bIsDone Then
            lc = "--R"
            rc &= lc
            Me.AddHistoryLogEntryStandardValueRule(70017, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddRight, BomHistoryTargets.LastLogEntry, "--R")
        End If
        oRule.SetMainProperties(80460, 0, 850, 0, 0, 0)
        ' A Lift & Slide handle gets the same fixed value as case 849, with no hand suffix.
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Lift & Slide Handle"
        If bIsDone Then
            lc = "B-L&SANHFB"
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(80460, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, "B-L&SANHFB")
        End If
        ' As the last step, this makes the result a single space for product type A whatever the
        ' lock type.
        bIsDone = winProps.iBasePType = ProductTypes.A
        If bIsDone Then
            lc = " "
            rc = lc
            Me.AddHistoryLogEntryStandardValueRule(72511, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.LastLogEntry, " ")
        End If

        '=========================END CASE 850==========================
        Return rc
    End Function
#End Region
#Region "Case 848"
    ''' <summary>
    ''' Dispatches on the Lock Type answer to one of three helpers, each of which takes and returns
    ''' the running value. If no listed lock type matches, the empty string is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848(ByVal SourceWindow As AWindow, _
              ByVal AssemblyID As Integer, _
              ByVal InstructionID As Integer) As String

        'Past this point is a LookupRoutine, which means it should return a value.
        'If its value is a constant it should have been done in the static data compile.
        'If the value is dynamic, it will be done here.
        'Command(s) to execute for lookups are in this CASE statement
        'BillOfMaterialsRules HardwareInclude.grd
        'LookupRoutine
        Dim rc As String = String.Empty 'Holds the value until it is passed back
        Dim SrcWin As AWindow = SourceWindow
        Dim SrcWrap As MIREVELWrapping = Nothing
        Dim SrcGrille As AGrilleApp = Nothing
        ' SrcWin is dereferenced here, so SourceWindow must not be Nothing.
        SrcWrap = SrcWin.ParentWrapping
        SrcGrille = SrcWin.Grilleapp
        Dim bIsDone As Boolean
        Dim oRule As New BOMRule()
        '*** Default Rule Info
        oRule.Window = SrcWin
        oRule.Wrapping = SrcWrap
        oRule.GrilleApp = SrcGrille
        ' The helpers receive winProps and pt, so any answers or cross-instruction lookups they
        ' need come from these objects.
        Dim winProps As New WindowInfo_WNAIV848(SrcWin)
        Dim pt As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(70001, 0, 0, 0, 0, 0)
        ' Rule 70001 covers both Standard backplates, regular and "D"; its helper receives oRule
        ' still carrying 70001.
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate"
        If bIsDone Then
            ' rc is passed to the helper by value, so this assignment is what carries the helper's
            ' result forward.
            rc = GetWindowInstructionValue_Case848_R70001(AssemblyID, InstructionID, rc, oRule, winProps, pt)
        End If
        oRule.SetMainProperties(70006, 0, 0, 0, 0, 0)
        ' The three conditions compare the same answer against distinct literals, so for a given
        ' answer at most one helper runs; each check still starts from whatever rc the earlier
        ' steps left.
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate"
        If bIsDone Then
            rc = GetWindowInstructionValue_Case848_R70006(AssemblyID, InstructionID, rc, oRule, winProps, pt)
        End If
        oRule.SetMainProperties(70011, 0, 0, 0, 0, 0)
        ' Only the "D" backplate form of the Level 40 handle reaches this helper; the regular
        ' backplate form is handled by rule 70006 above.
        bIsDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Ans, winProps.QV2_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate"
        If bIsDone Then
            rc = GetWindowInstructionValue_Case848_R70011(AssemblyID, InstructionID, rc, oRule, winProps, pt)
        End If
        '=========================END CASE 848==========================
        Return rc
    End Function
#End Region
#End Region

End Class
