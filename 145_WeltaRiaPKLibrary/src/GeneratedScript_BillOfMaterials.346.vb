' Builds part of a window instruction's return string by appending one-character codes chosen from
' the grille color answer and the window's iGPI value. Dispatcher functions test winProps.iGPI and
' forward to one leaf function per handled value. Leaf functions compare the grille color against
' fixed literals and append a letter on a match, or append "X" with no test at all. Every function
' takes rc by value and returns the extended string, so each caller must assign the result back.
' The shared oRule is reconfigured by SetMainProperties before each color test, and each appended
' letter is written to the history log.
Imports ZALDETIA.DataLayer
Imports System.Data.SqlClient
Imports ZALDETIA.Services
Imports ZALDETIA.DataServices
Imports ZALDETIA.ContentServices
Imports ZALDETIA.ContentServices.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends "B", "D" or "Q" to rc when the grille color is "White", "Tan" or "kaki"; any other
    ''' color returns rc unchanged. For example, rc "A" with color "Tan" returns "AD". The suffix in
    ''' the function name is not one of the rule ids it sets and logs (67101, 67103, 67104), so
    ''' search for those ids when tracing a history entry back to this code.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67102(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' sARV only holds the letter about to be appended. It is not read after the append, and
        ' the log call receives the same letter as a literal.
        Dim sARV As String = String.Empty

        ' SetMainProperties runs before CSRuleVariableValue so that the shared oRule carries rule
        ' 67101 when it is passed in. The same id goes to the history log below, and the 752
        ' matches the case number in the function names.
        oRule.SetMainProperties(67101, 0, 752, 0, 0, 0)
        ' The RuleVariable wraps gaProps.QV16_ga_GrilleColorAnswer as an Answer-type variable
        ' labelled "Grille Color". The value returned by CSRuleVariableValue, not the raw
        ' property, is what gets compared. VB string equality is used, so case sensitivity follows
        ' the project's Option Compare setting.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "B"
            ' rc is ByVal, so this concatenation reaches the caller's variable only when the
            ' caller assigns the returned string.
            rc &= sARV
            ' The log receives rc after the append, so the entry records the accumulated string
            ' (for example "AD") and the single letter as the last argument. An entry is written
            ' only when the color test passes.
            Me.AddHistoryLogEntryStandardValueRule(67101, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "B")
        End If

        ' Each color test is a separate If rather than an ElseIf, so all three tests run on every
        ' call. If CSRuleVariableValue yields the same color each time, at most one test matches
        ' and one letter is appended.
        oRule.SetMainProperties(67103, 0, 752, 0, 0, 0)
        ' The RuleVariable is rebuilt for each test and not reused, so every comparison gets its
        ' own evaluation against the freshly configured oRule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "D"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67103, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "D")
        End If

        ' Rule 67104 is the last color test. A color matching none of the three literals leaves rc
        ' exactly as it was passed in.
        oRule.SetMainProperties(67104, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "Q"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67104, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "Q")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Follows the same pattern as the 67101 group but with lower-case letters: "White" appends
    ''' "h", "Tan" appends "j" and "kaki" appends "k", logged under 67105, 67107 and 67108. For
    ''' example, rc "X" with color "White" returns "Xh".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67106(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        ' The rule id set here and the id logged inside the matching block must stay equal, or
        ' history entries would point at a different rule than the one evaluated.
        oRule.SetMainProperties(67105, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "h"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67105, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "h")
        End If

        oRule.SetMainProperties(67107, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "j"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67107, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "j")
        End If

        oRule.SetMainProperties(67108, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "k"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67108, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "k")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Appends "X" on every call and logs it under rule 67109, because the condition is the
    ''' constant True. No SetMainProperties call is made, so oRule keeps whatever rule id was last
    ''' set on it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67110(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        If True Then
            sARV = "X"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67109, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "X")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes on winProps.iGPI: 1 goes to the 67116 group, 2 to 67120, 5 to 67124 and 20 to 67128.
    ''' Any other value returns rc unchanged. The leaf functions shown never change winProps, so at
    ''' most one branch runs per call. For example, iGPI 2 with color "Tan" returns rc with "H"
    ''' appended.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67115(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Each branch reassigns rc from the callee's return value. Without the assignment the
        ' appended letter would be lost, because the callee only changes its own ByVal copy.
        If winProps.iGPI = 1 Then
            rc = Me.GetWindowInstructionValue_Case752_R67116(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 2 Then
            rc = Me.GetWindowInstructionValue_Case752_R67120(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 5 Then
            rc = Me.GetWindowInstructionValue_Case752_R67124(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' iGPI 20 leads to the function that appends "X" with no test, so for that value the
        ' result does not depend on the grille color.
        If winProps.iGPI = 20 Then
            rc = Me.GetWindowInstructionValue_Case752_R67128(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 1 under the 67115 dispatcher. "White" appends "E", "Tan" appends "G" and
    ''' "kaki" appends "R", with rule ids 67114, 67117 and 67118 set and logged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67116(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        oRule.SetMainProperties(67114, 0, 752, 0, 0, 0)
        ' The test shape matches the other leaves; only the rule id and the appended letter
        ' differ. Keep each SetMainProperties id equal to the id logged in the same block.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "E"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67114, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "E")
        End If

        oRule.SetMainProperties(67117, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "G"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67117, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "G")
        End If

        oRule.SetMainProperties(67118, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "R"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67118, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "R")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 2 under the 67115 dispatcher. "White" appends "F", "Tan" appends "H" and
    ''' "kaki" appends "S", under rules 67119, 67121 and 67122. For example, rc "P" with color
    ''' "kaki" returns "PS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67120(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        oRule.SetMainProperties(67119, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "F"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67119, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "F")
        End If

        oRule.SetMainProperties(67121, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "H"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67121, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "H")
        End If

        oRule.SetMainProperties(67122, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "S"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67122, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "S")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 5 under the 67115 dispatcher. "White" appends "e", "Tan" appends "f" and
    ''' "kaki" appends "g", under rules 67123, 67125 and 67126. These are lower-case and differ from
    ''' the "E" and "G" used for iGPI 1 only by case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67124(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        ' Rule 67123 is set just before its test, because oRule still holds the id from whatever
        ' call last configured it.
        oRule.SetMainProperties(67123, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "e"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67123, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "e")
        End If

        oRule.SetMainProperties(67125, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "f"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67125, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "f")
        End If

        oRule.SetMainProperties(67126, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "g"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67126, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "g")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 20 under the 67115 dispatcher. It appends "X" regardless of color, logs under
    ''' 67127 and does not reset oRule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67128(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        If True Then
            sARV = "X"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67127, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "X")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' A second dispatcher on the same iGPI values 1, 2, 5 and 20, routing to the 67131, 67135,
    ''' 67139 and 67143 groups. For example, iGPI 5 with color "White" appends "m", while iGPI 7
    ''' returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67130(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' The tests read winProps.iGPI afresh for each branch. Each value selects a different
        ' leaf, so the order of these Ifs does not change which letter is appended.
        If winProps.iGPI = 1 Then
            rc = Me.GetWindowInstructionValue_Case752_R67131(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 2 Then
            rc = Me.GetWindowInstructionValue_Case752_R67135(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 5 Then
            rc = Me.GetWindowInstructionValue_Case752_R67139(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 20 Then
            rc = Me.GetWindowInstructionValue_Case752_R67143(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 1 under the 67130 dispatcher. "White" appends "T", "Tan" appends "a" and
    ''' "kaki" appends "c", under rules 67129, 67132 and 67133.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67131(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        oRule.SetMainProperties(67129, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "T"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67129, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "T")
        End If

        oRule.SetMainProperties(67132, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "a"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67132, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "a")
        End If

        oRule.SetMainProperties(67133, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "c"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67133, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "c")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 2 under the 67130 dispatcher. "White" appends "U", "Tan" appends "b" and
    ''' "kaki" appends "d", under rules 67134, 67136 and 67137. For example, rc "Q" with color "Tan"
    ''' returns "Qb".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67135(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        oRule.SetMainProperties(67134, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "U"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67134, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "U")
        End If

        oRule.SetMainProperties(67136, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "b"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67136, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "b")
        End If

        oRule.SetMainProperties(67137, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "d"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67137, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "d")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 5 under the 67130 dispatcher. "White" appends "m", "Tan" appends "n" and
    ''' "kaki" appends "o", under rules 67138, 67140 and 67141.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67139(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        oRule.SetMainProperties(67138, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "m"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67138, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "m")
        End If

        oRule.SetMainProperties(67140, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Tan" Then
            sARV = "n"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67140, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "n")
        End If

        oRule.SetMainProperties(67141, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "kaki" Then
            sARV = "o"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67141, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "o")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 20 under the 67130 dispatcher. It appends "X" with no color test and logs
    ''' under 67142.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67143(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        If True Then
            sARV = "X"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67142, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "X")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' A third dispatcher that handles only iGPI 1, 2 and 20. iGPI 5 therefore returns rc unchanged
    ''' here, even though the other two dispatchers route it. For example, iGPI 5 with rc "AB"
    ''' returns "AB".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67145(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' As in the other dispatchers, the callee's return value replaces rc. An unmatched iGPI
        ' simply falls through to the final Return.
        If winProps.iGPI = 1 Then
            rc = Me.GetWindowInstructionValue_Case752_R67146(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 2 Then
            rc = Me.GetWindowInstructionValue_Case752_R67149(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If winProps.iGPI = 20 Then
            rc = Me.GetWindowInstructionValue_Case752_R67154(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Leaf for iGPI 1 under the 67145 dispatcher, with a different set of colors. "White" appends
    ''' "V", "Brass" appends "J" and "Pewter" appends "M". "Tan" and "kaki" append nothing here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67146(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sARV As String = String.Empty

        ' Rule 67151 is tested first, ahead of 67144 and 67147. The tests run in code order rather
        ' than rule-id order, and that is also the order in which their log entries appear.
        oRule.SetMainProperties(67151, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "White" Then
            sARV = "V"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67151, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "V")
        End If

        oRule.SetMainProperties(67144, 0, 752, 0, 0, 0)
        ' The "Brass" literal appears only in this function, so for iGPI 1 under this dispatcher a
        ' "Brass" grille yields "J", while the other leaves append nothing for it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Brass" Then
            sARV = "J"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67144, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "J")
        End If

        oRule.SetMainProperties(67147, 0, 752, 0, 0, 0)
        ' A color matching none of "White", "Brass" or "Pewter" leaves rc unchanged, and the
        ' function returns it as passed in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Undefined, "", "Grille Color")) = "Pewter" Then
            sARV = "M"
            rc &= sARV
            Me.AddHistoryLogEntryStandardValueRule(67147, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Pass, BomHistoryTargets.ReturnValue, "M")
        End If


        ' Returns the possibly extended rc, which the 67145 dispatcher assigns back to its own rc.
        Return rc
    End Function


End Class
