' Builds parts of a bill-of-materials string for case 752 by appending short codes to a
' caller-supplied string, based on a window's screen and operating-panel answers. Each function
' runs a fixed sequence of rules. For each rule it points the shared BOMRule at a rule id, tests
' answers from the window info through CSRuleVariableValue, and on a match appends that rule's
' code and writes a history entry. Rules within a function are not exclusive and run in source
' order, so one call can append several codes, and their order in the result follows the order of
' the blocks. Because rc is passed by value, the caller receives the extended string only through
' the return value.
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case 752"

    ''' <summary>
    ''' Appends "d" when a single sliding screen is installed, "R" when a single sliding screen is
    ''' on the right, and "-" when there is no screen. The first two tests overlap, so One Sliding
    ''' Screen with Installed Screen and Right gives rc plus "dR". One Sliding Screen with Loose
    ''' Screen and Left appends nothing and returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67228(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                                    ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV752, _
                                                                    ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sRet only holds the code of the last matched rule, while the result is built in rc, a
        ' by-value copy of the caller's string.
        Dim sRet As String = String.Empty


        ' The same oRule instance is reused for every rule in these functions, so it is re-pointed
        ' at the current rule id, with 752 as the case, before that rule's conditions run. Moving
        ' a condition above its SetMainProperties call would hand CSRuleVariableValue an oRule
        ' still set to the previous rule.
        oRule.SetMainProperties(67227, 0, 752, 0, 0, 0)
        ' AndAlso short-circuits, so the installation answer is only looked up through
        ' CSRuleVariableValue once the screen option has already matched.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.Text, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.Questions, "Screen", "Screen Installation")) = "Installed Screen" Then
            sRet = "d"
            ' Codes are added to whatever rc already holds and never replace it, so any prefix the
            ' caller passed in is kept at the front of the result.
            rc &= sRet
            ' The history entry is written after the append, so it records the cumulative string
            ' including this code, along with the rule id and the code itself. Every rule in this
            ' file passes the two -1 arguments unchanged.
            AddHistoryLogEntryStandardValueRule(67227, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "d")
        End If

        ' Rule 72305 does not test the installation answer, so it can fire together with the rule
        ' above, and the block order makes the combined result "dR" rather than "Rd".
        oRule.SetMainProperties(72305, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.Text, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) = "Right" Then
            sRet = "R"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(72305, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "R")
        End If

        oRule.SetMainProperties(67229, 0, 752, 0, 0, 0)
        ' A "None" screen option cannot satisfy either rule above, so "-" is the only code
        ' appended when there is no screen.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "None" Then
            sRet = "-"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67229, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "-")
        End If

        ' Answers that match no rule, for example Two Sliding Screens, leave rc exactly as it was
        ' passed in.
        Return rc
    End Function
    ''' <summary>
    ''' Appends "X" for two sliding screens and "-" for no screen. For a single sliding screen it
    ''' appends side codes from both the side rules and the loose-screen rules. A single loose
    ''' screen on the left matches rules 67231 and 67235 in turn, giving rc plus "Ll", while an
    ''' installed single screen on the right yields only "R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67232(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                            ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV752, _
                                                            ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRet As String = String.Empty


        oRule.SetMainProperties(67252, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "Two Sliding Screens" Then
            sRet = "X"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67252, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "X")
        End If

        oRule.SetMainProperties(67231, 0, 752, 0, 0, 0)
        ' Side rules 67231 and 67233 ignore the installation answer, so they fire for both
        ' installed and loose single screens.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.Text, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) = "Left" Then
            sRet = "L"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67231, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "L")
        End If

        oRule.SetMainProperties(67233, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.Text, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) = "Right" Then
            sRet = "R"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67233, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "R")
        End If

        oRule.SetMainProperties(67235, 0, 752, 0, 0, 0)
        ' The loose-screen rules append a lower-case side code after the upper-case one added
        ' above, so these blocks must stay below the side rules to keep the "Ll" and "Rr" order.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.Text, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.Questions, "Screen", "Screen Installation")) = "Loose Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.Text, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) = "Left" Then
            sRet = "l"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67235, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "l")
        End If

        oRule.SetMainProperties(67236, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.Text, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.Questions, "Screen", "Screen Installation")) = "Loose Screen" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.Text, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.Questions, "Screen", "Screen Side")) = "Right" Then
            sRet = "r"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67236, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "r")
        End If

        oRule.SetMainProperties(67234, 0, 752, 0, 0, 0)
        ' Two Sliding Screens and None never satisfy the One Sliding Screen rules, so each of
        ' those answers contributes exactly one code. A single screen whose side is neither Left
        ' nor Right contributes none.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "None" Then
            sRet = "-"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67234, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "-")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends a screen code followed by an operating-panel code: "C" for one sliding screen or "c"
    ''' for none, then "-L" or "-R" from the exterior-view operating panel answer. The two groups
    ''' test different answers, so One Sliding Screen with Center Panel Operating Left gives rc plus
    ''' "C-L", while Two Sliding Screens with the same panel gives only "-L".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67239(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                            ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV752, _
                                                            ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRet As String = String.Empty


        oRule.SetMainProperties(67237, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "One Sliding Screen" Then
            sRet = "C"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67237, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "C")
        End If

        oRule.SetMainProperties(67240, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "None" Then
            sRet = "c"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67240, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "c")
        End If

        oRule.SetMainProperties(79864, 0, 752, 0, 0, 0)
        ' These rules read the unit-type question rather than the screen question, so they run
        ' whichever screen code, if any, was appended above. Any other panel answer adds nothing
        ' here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
            sRet = "-L"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(79864, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "-L")
        End If

        oRule.SetMainProperties(79865, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            sRet = "-R"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(79865, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "-R")
        End If

        ' The result gains at most one screen code and at most one panel code, because each group
        ' compares a single answer against distinct values.
        Return rc
    End Function
    ''' <summary>
    ''' Appends "X" for two sliding screens or "-" for no screen. A single sliding screen matches
    ''' neither rule, so for that answer rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67206(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                            ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV752, _
                                                            ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRet As String = String.Empty


        oRule.SetMainProperties(67253, 0, 752, 0, 0, 0)
        ' Rule ids 67253 and 67254 differ from those of the equivalent tests in the 67232
        ' function, so history entries from the two functions carry different ids.
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "Two Sliding Screens" Then
            sRet = "X"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67253, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "X")
        End If

        oRule.SetMainProperties(67254, 0, 752, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.Text, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.Questions, "Screen", "Screen Option")) = "None" Then
            sRet = "-"
            rc &= sRet
            AddHistoryLogEntryStandardValueRule(67254, rc, AssemblyID, InstructionID, -1, -1, _
                                                NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOMString, _
                                                "-")
        End If

        ' Holds at most one appended code, since the two conditions compare the screen option
        ' against different values.
        Return rc
    End Function


#End Region

End Class
