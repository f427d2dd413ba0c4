' Computes the text value of one window part instruction by running a fixed sequence of rule
' checks over a running string, rc, which each routine receives and hands back. The dispatcher in
' the assembly 128 region tests part, assembly and series numbers, and question answers read from
' winProps or gaProps. On each match it passes the current string to a case routine and keeps that
' routine's result, so a later match overrides an earlier one. Leaf routines build labelled
' exterior/interior color strings from other instructions of the current assembly, or force the
' value to "No". Each value set here is followed by a history log entry with the rule number and
' the updated string, and each question test is preceded by oRule.SetMainProperties with that
' test's rule number.
Imports PKDataAccess
Imports WeltaRia.Common.ServiceContracts.PkDataAccess
Imports WeltaRia.Utilities.ServiceContracts.PDMFramework
Imports WeltaRia.Common.ServiceContracts.PkInterface
Imports PKDataHelper
Imports PKInterface.ServiceContracts.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "AssemblyID_193_PartIDs_AllQuestionGroups"
    ''' <summary>
    ''' Builds the instruction value from the current assembly's exterior and interior glass/panel
    ''' moulding colors. It ignores the incoming rc and always returns a freshly built "EXT: ... /
    ''' INT: ..." string.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R75463(
                     ByVal AssemblyID As Integer, ByVal PartID As Integer,
                     ByVal InstructionID As Integer,
                     ByVal rc As String, ByVal oRule As BOMRule,
                     ByVal gaProps As GrilleAppInfo_WNPIV267,
                     ByVal winProps As WindowInfo_WNPIV267,
                     ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim rcTest As Boolean
        ' The condition is fixed to True, so the block below runs on every call and the incoming
        ' rc is always discarded.
        rcTest = True 'Determine the value
        'Case 267_R75463
        If rcTest Then
            sTempValue = "EXT: "
            ' Assigning rather than appending starts the string over. The matching history entry
            ' is logged as Apply, while the appends that follow are logged as Call.
            rc = sTempValue
            ' The history call receives rc after it was set, so the log shows the string as it
            ' stands after this step ("EXT: ").
            AddHistoryLogEntryStandardValueRule(75462, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "EXT: ")
            ' Looks up another instruction's value on the current assembly by its caption.
            ' Whatever it returns, empty text included, is concatenated as is.
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Glass/Nobel Panel Moulding Color")
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(75461, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Glass/Nobel Panel Moulding Color")

            sTempValue = " / INT: "
            ' Worked example: if the exterior lookup gives "X", rc is now "EXT: X / INT: ". An
            ' empty lookup leaves "EXT:  / INT: " with a doubled space.
            rc = rc & sTempValue
            AddHistoryLogEntryStandardValueRule(75460, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, " / INT: ")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Glass/Nobel Panel Moulding Color")
            ' Completes the string. With exterior "X" and interior "Y" the result is "EXT: X /
            ' INT: Y".
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(75459, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Glass/Nobel Panel Moulding Color")

        End If
        ' Only the returned value carries the result, because rc is passed ByVal and the caller's
        ' variable is not changed.
        Return rc
    End Function

    ''' <summary>
    ''' Same shape as the moulding case above, but it reads the current assembly's exterior and
    ''' interior door colors. Its history rule numbers are logged in the order 62471, 62466, 62470,
    ''' 62469.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R62467(
                     ByVal AssemblyID As Integer, ByVal PartID As Integer,
                     ByVal InstructionID As Integer,
                     ByVal rc As String, ByVal oRule As BOMRule,
                     ByVal gaProps As GrilleAppInfo_WNPIV267,
                     ByVal winProps As WindowInfo_WNPIV267,
                     ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim rcTest As Boolean
        ' Always True, so the door color string is always rebuilt from scratch.
        rcTest = True 'Determine the value
        'Case 267_R62467
        If rcTest Then
            sTempValue = "EXT: "
            ' Replaces whatever value the caller passed in. The first step is logged as Apply, and
            ' the steps after it as Call.
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(62471, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "EXT: ")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(62466, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")

            sTempValue = " / INT: "
            rc = rc & sTempValue
            AddHistoryLogEntryStandardValueRule(62470, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, " / INT: ")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Door Color")
            ' Result example: exterior "X" and interior "Y" give "EXT: X / INT: Y".
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(62469, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Door Color")

        End If
        Return rc
    End Function
#End Region ' AssemblyID_193_PartIDs_AllQuestionGroups
#Region "AssemblyID_128_PartIDs_AllQuestionGroups"
    ''' <summary>
    ''' Dispatcher for this instruction. About twenty independent tests run in a fixed order, and
    ''' each one that matches replaces rc with the result of its case routine or a literal. Nothing
    ''' returns early, so when several tests match, the last one in this order decides the value.
    ''' Reordering the blocks changes results for units that satisfy more than one test.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68173(
                     ByVal AssemblyID As Integer, ByVal PartID As Integer,
                     ByVal InstructionID As Integer,
                     ByVal rc As String, ByVal oRule As BOMRule,
                     ByVal gaProps As GrilleAppInfo_WNPIV267,
                     ByVal winProps As WindowInfo_WNPIV267,
                     ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim rcTest As Boolean
        ' Each test builds rcTest as an OR over a list of IDs. After the first match, the "If Not
        ' rcTest" guard skips the rest of the list.
        rcTest = (PartID = 417)
        If Not rcTest Then rcTest = (PartID = 418)
        If rcTest Then
            ' Part 417 or 418 goes to the grille color routine, which may itself branch further
            ' for part 418.
            rc = GetWindowPartInstructionValue_Case267_R68175(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' rcTest is recomputed from scratch here, so a match in the part test above does not carry
        ' into this assembly test.
        rcTest = (AssemblyID = 172)
        If Not rcTest Then rcTest = (AssemblyID = 172)
        If Not rcTest Then rcTest = (AssemblyID = 174)
        If Not rcTest Then rcTest = (AssemblyID = 132)
        If Not rcTest Then rcTest = (AssemblyID = 171)
        If Not rcTest Then rcTest = (AssemblyID = 173)
        If Not rcTest Then rcTest = (AssemblyID = 175)
        If Not rcTest Then rcTest = (AssemblyID = 130)
        If Not rcTest Then rcTest = (AssemblyID = 169)
        If Not rcTest Then rcTest = (AssemblyID = 131)
        If Not rcTest Then rcTest = (AssemblyID = 170)
        If rcTest Then
            ' Its result replaces rc. Later blocks still see it and may overwrite it again.
            rc = GetWindowPartInstructionValue_Case267_R68206(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        rcTest = (AssemblyID = 193)
        If Not rcTest Then rcTest = (AssemblyID = 194)
        If Not rcTest Then rcTest = (AssemblyID = 196)
        If Not rcTest Then rcTest = (AssemblyID = 197)
        If Not rcTest Then rcTest = (AssemblyID = 195)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R88343(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' The rule number is set on oRule before the paint-answer tests below, which pass oRule
        ' into CSRuleVariableValue.
        oRule.SetMainProperties(68216, 0, 0, 0, 0, 0)
        ' Each assembly check is paired with the paint answer through AndAlso, so the answer is
        ' only read once the AssemblyID matches. Example: AssemblyID 129 with paint answer "Yes"
        ' makes rcTest True here, and the remaining alternatives are skipped.
        rcTest = (AssemblyID = 129) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 126) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 128) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 127) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 218) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 216) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 214) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 215) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 217) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 380) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 379) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If Not rcTest Then rcTest = (AssemblyID = 377) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        ' Reached for any of the listed assemblies whose paint answer is anything other than "No",
        ' including "Unanswered".
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R68216(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Parts 532 and 533 are selected by part number alone, with no question test.
        rcTest = (PartID = 532)
        If Not rcTest Then rcTest = (PartID = 533)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R86338(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Assemblies 24 and 39 share one case routine.
        rcTest = (AssemblyID = 24)
        If Not rcTest Then rcTest = (AssemblyID = 39)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R68221(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        rcTest = (AssemblyID = 213)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R72941(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Switches oRule to rule 68721 before the series and paint tests.
        oRule.SetMainProperties(68721, 0, 0, 0, 0, 0)
        ' For series 19 the paint answer must be none of "Interior", "No" or "Unanswered".
        ' Example: series 19 with "Yes" passes all three checks. The same answer with "No" fails
        ' at the second check.
        rcTest = (winProps.iSeriesID = 19) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "Interior")
        rcTest = rcTest AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        rcTest = rcTest AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "Unanswered")
        ' The series 24 branch repeats the same three exclusions, and it is only evaluated when
        ' series 19 did not match.
        If Not rcTest Then
            rcTest = (winProps.iSeriesID = 24) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "Interior")
            rcTest = rcTest AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
            rcTest = rcTest AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "Unanswered")
        End If
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R68721(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Rule 86260 matches series 19 or 24 with the operating panel answer exactly "Center Panel
        ' Operating Left" or "Center Panel Operating Right". The four alternatives are tried in
        ' turn.
        oRule.SetMainProperties(86260, 0, 0, 0, 0, 0)
        rcTest = (winProps.iSeriesID = 19) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        If Not rcTest Then
            rcTest = (winProps.iSeriesID = 19) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        End If
        If Not rcTest Then
            rcTest = (winProps.iSeriesID = 24) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        End If
        If Not rcTest Then
            rcTest = (winProps.iSeriesID = 24) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        End If
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R86260(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Rule 88011 needs the exact answer "Center Panel Operating", so the Left/Right answers
        ' tested just above do not match it. Equality is an exact string comparison.
        oRule.SetMainProperties(88011, 0, 0, 0, 0, 0)
        rcTest = (winProps.iSeriesID = 19) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating")
        If Not rcTest Then
            rcTest = (winProps.iSeriesID = 24) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV41_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.QuestionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating")
        End If
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R88011(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Unlike the earlier SetMainProperties calls, this one passes 267 in the fifth argument.
        ' The same rule number, 72409, is written to the history log below.
        oRule.SetMainProperties(72409, 0, 0, 0, 267, 0)
        ' Part 299 or 380 with sill type "Aluminum Sill" forces the value to "No". This discards
        ' any string built by the earlier blocks.
        rcTest = (PartID = 299) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV45_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV45_Frame_SillTypeAnswer, RuleSections.QuestionValue, "Frame", "Sill Type")) = "Aluminum Sill")
        If Not rcTest Then
            rcTest = (PartID = 380) AndAlso
                     (CSRuleVariableValue(oRule, New RuleVariable("QV45_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV45_Frame_SillTypeAnswer, RuleSections.QuestionValue, "Frame", "Sill Type")) = "Aluminum Sill")
        End If
        If rcTest Then
            sTempValue = "No"
            rc = sTempValue
            ' Logged as Apply because the value is replaced, not appended.
            AddHistoryLogEntryStandardValueRule(72409, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "No")
        End If
        oRule.SetMainProperties(69688, 0, 0, 0, 267, 0)
        ' Part 499 takes the exterior frame color of the current assembly whenever the paint
        ' answer is not "No".
        rcTest = (PartID = 499) AndAlso
                 (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If rcTest Then
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            ' Direct assignment again replaces the running value rather than appending to it.
            rc = sTempValue
            AddHistoryLogEntryVirtualFunctionRule(69688, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If
        ' Part 508 is routed by part number alone.
        rcTest = (PartID = 508)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R72404(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Rule 72600 applies to every assembly and part. It only requires a paint answer that is
        ' neither "Unanswered" nor "No", so a painted unit can still have its value replaced here
        ' after earlier matches.
        oRule.SetMainProperties(72600, 0, 0, 0, 0, 0)
        ' Both exclusions must hold. For example, "Yes" passes, "No" fails at the second line, and
        ' "Unanswered" fails at the first.
        rcTest = Not (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) = "Unanswered")
        rcTest = rcTest AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.QuestionValue, "Color / Finish", "Paint")) <> "No")
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R72600(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' The final test checks the series ID against a list of seven values. Because it runs
        ' last, a match here has the final say over every block above.
        rcTest = (winProps.iSeriesID = 2)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 5)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 6)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 4)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 23)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 21)
        If Not rcTest Then rcTest = (winProps.iSeriesID = 22)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R73955(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' Returns the value left by the last matching block, or the incoming rc unchanged if
        ' nothing matched.
        Return rc
    End Function

    ''' <summary>
    ''' Grille color case for parts 417 and 418. It first builds an "EXT: ... / INT:..." string from
    ''' the current assembly's grille colors. It then replaces that string with "No" unless the
    ''' paint grilles answer is "Yes", and finally sends part 418 on to a further grille check.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68175(
                     ByVal AssemblyID As Integer, ByVal PartID As Integer,
                     ByVal InstructionID As Integer,
                     ByVal rc As String, ByVal oRule As BOMRule,
                     ByVal gaProps As GrilleAppInfo_WNPIV267,
                     ByVal winProps As WindowInfo_WNPIV267,
                     ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim rcTest As Boolean
        ' Always True, so the color string is always built before the paint grilles test can
        ' override it.
        rcTest = True 'Determine the value
        'Case 267_R68175
        If rcTest Then
            sTempValue = "EXT: "
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(68172, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "EXT: ")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Exterior Color")
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(68176, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Exterior Color")

            ' This separator has no trailing space, so exterior "X" and interior "Y" give "EXT: X
            ' / INT:Y".
            sTempValue = " / INT:"
            rc = rc & sTempValue
            AddHistoryLogEntryStandardValueRule(68177, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, " / INT:")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Interior Color")
            rc = rc & sTempValue
            AddHistoryLogEntryVirtualFunctionRule(68178, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Call, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Interior Color")

        End If
        ' Sets rule 86582 before reading the paint grilles answer from gaProps rather than
        ' winProps. Its fourth and fifth arguments, 138 and 267, differ from the dispatcher's
        ' calls.
        oRule.SetMainProperties(86582, 0, 0, 138, 267, 0)
        ' Any answer other than exactly "Yes", including an empty or unanswered one, throws away
        ' the color string just built and yields "No".
        rcTest = Not (CSRuleVariableValue(oRule, New RuleVariable("QV32_ga_PaintGrillesAnswer", RuleVariableTypes.QuestionAnswer, gaProps.QV32_ga_PaintGrillesAnswer, RuleSections.QuestionValue, "", "Paint Grilles")) = "Yes")
        If rcTest Then
            sTempValue = "No"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(86582, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Apply, BomHistoryTargets.Instruction, "No")
        End If
        ' Part 418 is passed on after the "No" override, so the next routine sees either the color
        ' string or "No".
        rcTest = (PartID = 418)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R86850(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' For part 417 the result is either the grille color string or "No". For part 418 it is
        ' whatever the further check returns.
        Return rc
    End Function

    ''' <summary>
    ''' Routes part 418 by the iGAI value on gaProps. Only values 1 and 2 lead to another case
    ''' routine, and any other value returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R86850(
                     ByVal AssemblyID As Integer, ByVal PartID As Integer,
                     ByVal InstructionID As Integer,
                     ByVal rc As String, ByVal oRule As BOMRule,
                     ByVal gaProps As GrilleAppInfo_WNPIV267,
                     ByVal winProps As WindowInfo_WNPIV267,
                     ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcTest As Boolean
        ' Checks 2 before 1. The order has no effect on the result, since both lead to the same
        ' call.
        rcTest = (gaProps.iGAI = 2)
        If Not rcTest Then rcTest = (gaProps.iGAI = 1)
        If rcTest Then
            rc = GetWindowPartInstructionValue_Case267_R86851(
                     AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps,
                     oAttributes)
        End If
        ' With iGAI outside 1 and 2, the caller gets back exactly the string it passed in.
        Return rc
    End Function

#End Region ' AssemblyID_128_PartIDs_AllQuestionGroups


End Class
