' Builds case 551 window instruction values by appending codes to the caller's running string rc
' and returning it. Each function tests conditions on the WindowInfo_WNAIV551 properties or on a
' rule question answer, then appends the matching literal. It also writes a history entry holding
' a rule number, the updated rc and the appended value. The value builds up in rc rather than in
' the local result variable, so callers pass in the string built so far and must use the return
' value.
Imports System.Data.SqlClient
Imports System.Math
Imports ZALDETIA.Data
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Value Definitions: Case 551"

    ''' <summary>
    ''' Appends "76" unconditionally, because 1 = 1 is always true, and logs it under rule 68798.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551_R68799(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV551, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = [String].Empty

        ' Conditions
        If 1 = 1 Then
            result = "76"
            rc += result
            ' rc already includes the new value when it is logged, so the history entry records
            ' the whole string built so far.
            AddHistoryLogEntryStandardValueRule(68798, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "76")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Picks a height code by rounding DV4_PanelHeightValue up to the next of 79, 84 or 95. The
    ''' ranges do not overlap, so at most one code is appended; for example, 82 appends "84" and
    ''' exactly 79 appends "79". A height above 95 appends nothing and returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551_R68800(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV551, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = [String].Empty

        ' Conditions
        If winProps.DV4_PanelHeightValue <= 79 Then
            result = "79"
            rc += result
            AddHistoryLogEntryStandardValueRule(61979, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "79")
        End If

        ' Conditions
        If winProps.DV4_PanelHeightValue > 79 AndAlso winProps.DV4_PanelHeightValue <= 84 Then
            result = "84"
            rc += result
            AddHistoryLogEntryStandardValueRule(61980, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "84")
        End If

        ' Conditions
        If winProps.DV4_PanelHeightValue > 84 AndAlso winProps.DV4_PanelHeightValue <= 95 Then
            result = "95"
            rc += result
            AddHistoryLogEntryStandardValueRule(61981, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "95")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "C" unconditionally and logs it under rule 88209.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551_R88210(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV551, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = [String].Empty

        ' Conditions
        If 1 = 1 Then
            result = "C"
            rc += result
            AddHistoryLogEntryStandardValueRule(88209, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "C")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "C" when the door panel question answer equals the edge cap option and "R"
    ''' otherwise. Each test first sets the rule's main properties to a rule number, 87014 or 87015,
    ''' and the same number is passed to its history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551_R88208(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV551, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = [String].Empty

        ' Conditions
        oRule.SetMainProperties(87014, 0, 551, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Window, "Door Panel", "Edge Cap and 18"" lock block")) <> "Edge Cap and 18"" lock block" Then
            result = "R"
            rc += result
            AddHistoryLogEntryStandardValueRule(87014, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "R")
        End If

        ' Conditions
        oRule.SetMainProperties(87015, 0, 551, 0, 0, 0)
        ' This is the opposite of the first comparison. If the lookup returns the same answer both
        ' times, only one of "R" or "C" is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.Window, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block" Then
            result = "C"
            rc += result
            AddHistoryLogEntryStandardValueRule(87015, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ColonDelimit, BomHistoryTargets.WindowInstWindowValue, "C")
        End If
        Return rc
    End Function

#End Region

End Class
