' Computes the text for a window part instruction by passing a string, rc, through a chain of rule
' functions, each of which leaves it as it is, replaces it or appends to it. Gate functions test
' conditions and hand rc to an action function. Some gates test hardware answers from winProps,
' such as lock type, lock color and paint, and these first set a rule number on oRule. Other gates
' test only the series or the part ID. Action functions build the value piece by piece and log
' each step in the BOM history with its own rule number and an Include or Append action. Because
' rc is passed ByVal, a caller keeps a change only by assigning the returned string back, as every
' gate here does.
Imports WeltaRia.Interface
Imports System.Data.SqlClient


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Generated Rules"
    ''' <summary>
    ''' Gate for rule 82356: runs that action when the condition holds and otherwise hands back rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82354(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' The number set here is the same one in the name of the action called below; oRule is
        ' then passed into every CSRuleVariableValue call in the condition.
        oRule.SetMainProperties(82356, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads: series 19, or series 24, or One Point
        ' with a painted handle, or Two Point with a painted handle, or a lock type that is
        ' neither mortise type. Only a mortise lock whose painted-handle answer is not "Yes", on a
        ' series other than 19 or 24, skips the action. For example, series 5 with "Mortise Two
        ' Point" and handle "No" leaves rc unchanged.
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.QV, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.QV, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise One Point" Then
            ' The result is assigned back because the callee cannot change this function's copy of
            ' rc.
            rc = GetWindowPartInstructionValue_Case267_R82356(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Action for rule 82356: discards the incoming rc and builds "EXT:No / INT:" followed by the
    ''' "Interior Frame Color" instruction value of the current assembly. For example, a lookup of
    ''' "White" gives "EXT:No / INT:White".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82356(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        ' The test is constant, so the block always runs.
        If 1 = 1 Then
            'SET QV
            sSqlGeneric = "EXT:No"
            ' A set step replaces whatever rc held and is logged as Include; later steps are
            ' logged as Append.
            rc = sSqlGeneric
            ' Each history entry receives rc as built so far plus the literal that was added, so
            ' the log shows the value after every step.
            AddHistoryLogEntryStandardValueRule(82353, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, 4, "EXT:No")

            'APPEND QV
            sSqlGeneric = " / INT:"
            rc += sSqlGeneric
            AddHistoryLogEntryStandardValueRule(82351, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, 4, " / INT:")

            'APPEND OtherAssembly
            sSqlGeneric = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            ' An empty lookup result leaves rc ending in "EXT:No / INT:".
            rc += sSqlGeneric
            ' A lookup step is logged with the routine's display name and its two arguments
            ' instead of a literal value.
            AddHistoryLogEntryVirtualFunctionRule(82350, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")

        End If
        Return rc
    End Function
    ''' <summary>
    ''' Gate for rule 89262: fires only for a One Point or Two Point mortise lock when the paint
    ''' answer is exactly "Interior".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R89266(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(89262, 0, 0, 0, 0, 0)
        ' For example, "Mortise One Point" with paint "Exterior" fails both groups, so rc comes
        ' back unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QV, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QV, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" Then
            rc = GetWindowPartInstructionValue_Case267_R89262(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Action for rule 89262: always ends with rc equal to "EXT:W141 / INT:No", written as a set
    ''' step and then an append step.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R89262(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        If 1 = 1 Then
            'SET QV
            sSqlGeneric = "EXT:W141"
            rc = sSqlGeneric
            AddHistoryLogEntryStandardValueRule(89263, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, 4, "EXT:W141")

            'APPEND QV
            sSqlGeneric = " / INT:No"
            rc += sSqlGeneric
            AddHistoryLogEntryStandardValueRule(89264, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, 4, " / INT:No")

        End If
        Return rc
    End Function
    ''' <summary>
    ''' Appends "No" without resetting rc, so the result depends on what earlier rules left there.
    ''' For example, "ABC" becomes "ABCNo", and Nothing is treated as empty and gives "No".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82348(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        If 1 = 1 Then
            'APPEND QV
            sSqlGeneric = "No"
            rc += sSqlGeneric
            AddHistoryLogEntryStandardValueRule(82347, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Append, 4, "No")

        End If
        Return rc
    End Function
    ''' <summary>
    ''' Gate and action in one function. The rule is set with 267 as its fifth argument, and the
    ''' same rule number, 81382, is used for the history entry.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R89267(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        oRule.SetMainProperties(81382, 0, 0, 0, 267, 0)
        ' Matches either mortise lock type whose painted-handle answer is anything but "Yes",
        ' which is the mortise case that R82354 rejects outside series 19 and 24. For example,
        ' "Mortise One Point" with handle "No" sets rc to "No".
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.QV, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) <> "Yes" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.QV, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
            'SET QV
            sSqlGeneric = "No"
            ' The value is set rather than appended, so any earlier content of rc is lost.
            rc = sSqlGeneric
            AddHistoryLogEntryStandardValueRule(81382, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, 4, "No")

        End If
        Return rc
    End Function
    ''' <summary>
    ''' Gate and action in one function: any mortise lock type paired with either of the two white
    ''' lock colors sets rc to "EXT:S-14P / INT:No" under rule 87018, with one Include entry.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88539(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        oRule.SetMainProperties(87018, 0, 0, 0, 267, 0)
        ' The four AndAlso pairs joined by OrElse cover each pairing of the two mortise types with
        ' the two white colors. "Mortise Two Point" with "Contemporary White Ext White Int"
        ' matches through the last pair; any other color leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" Then
            'SET QV
            sSqlGeneric = "EXT:S-14P / INT:No"
            rc = sSqlGeneric
            AddHistoryLogEntryStandardValueRule(87018, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, 4, "EXT:S-14P / INT:No")

        End If
        ' When no pair matched, the incoming rc is returned as it was.
        Return rc
    End Function
    ''' <summary>
    ''' Uses the same condition as R88539 but writes "EXT:A-33P / INT:No" under rule 87016. When
    ''' both run on the same input, rc keeps the value of whichever runs later.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88540(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSqlGeneric As String = String.Empty
        oRule.SetMainProperties(87016, 0, 0, 0, 267, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.QV, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.QV, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" Then
            'SET QV
            sSqlGeneric = "EXT:A-33P / INT:No"
            ' The whole value is set in one step and logged once as Include.
            rc = sSqlGeneric
            AddHistoryLogEntryStandardValueRule(87016, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, 4, "EXT:A-33P / INT:No")

        End If
        Return rc
    End Function
    ''' <summary>
    ''' Routes by series: series 1 and 18 go to R72606 and every other series goes to R72602. No
    ''' oRule properties are set because neither test reads a rule variable.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72600(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' This test is the exact complement of the one below, so for a given series only one of
        ' the two routes is meant to apply.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowPartInstructionValue_Case267_R72602(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' The result of the first route flows into this call, so if both ran, the second would see
        ' the first's value of rc.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowPartInstructionValue_Case267_R72606(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Routes by part ID: 499 goes to R72603, and 495 or 501 go to R72604. PartID is a local copy,
    ''' so at most one branch runs, and any other part returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72602(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If PartID = 499 Then
            rc = GetWindowPartInstructionValue_Case267_R72603(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Parts 495 and 501 share one rule, so they always receive the same treatment here.
        If PartID = 495 OrElse PartID = 501 Then
            rc = GetWindowPartInstructionValue_Case267_R72604(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc
    End Function

#End Region
End Class
