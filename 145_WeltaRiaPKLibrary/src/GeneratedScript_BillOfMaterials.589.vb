' Builds one bill-of-materials instruction value for window case 417 by adding to the incoming
' text and returning it. The entry method checks the panel answers to pick at most one of two
' helpers. One helper writes width and height taken from other assembly instructions. The other
' writes a "CUSTOM : " prefix followed by the custom panel answer. The entry method then always
' appends a fixed panel description. Every replace or append is followed by a history log call
' that records the rule number, the action and the source of the value.
Imports System
Imports System.Math
Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Foundation
Imports WeltaRia.Interface.RuleAttributes
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Part Support Routines: """


#Region "Dynamic Component Part Instruction Values: Windows: "

    ''' <summary>
    ''' Either R66545 (dimensions) or R66547 (custom text) may run, but never both. For a product
    ''' type other than ExecutivePanel, both branches test QV11: R66545 needs an answer that is
    ''' neither "Unanswered" nor "Custom Pattern", and R66547 needs exactly "Custom Pattern". For
    ''' ExecutivePanel, QV13 is tested the same way. If the answer is "Unanswered", neither helper
    ''' runs and only the trailing literal is added to rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56145(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty

        Dim bDidSomething As Boolean

        ' The rule number is set on oRule before the checks, so the CSRuleVariableValue lookups
        ' that follow are evaluated under rule 66545.
        oRule.SetMainProperties(66545, 0, 0, 0, 0, 0)
        bDidSomething = (Not (winProps.iPType = ProductTypes.ExecutivePanel)) AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV11_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) = "Unanswered"))
        bDidSomething = bDidSomething AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV11_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) = "Custom Pattern"))

        ' This branch is reached only when the non-ExecutivePanel test failed, so it checks the
        ' sidelite answer in its place. The product-type test keeps the two branches from both
        ' being true.
        If Not bDidSomething Then
            bDidSomething = (winProps.iPType = ProductTypes.ExecutivePanel) AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV13_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV13_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) = "Unanswered"))
            bDidSomething = bDidSomething AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV13_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV13_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern"))
        End If

        If bDidSomething = True Then
            ' rc is passed ByVal, so the helper's changes are kept only because its return value
            ' is assigned back to rc.
            rc = GetWindowPartInstructionValue_Case417_R66545(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' Rule 66547 handles exactly the "Custom Pattern" answer that rule 66545 excluded above.
        oRule.SetMainProperties(66547, 0, 0, 0, 0, 0)
        bDidSomething = (Not (winProps.iPType = ProductTypes.ExecutivePanel)) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV11_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) = "Custom Pattern")

        If Not bDidSomething Then
            bDidSomething = (winProps.iPType = ProductTypes.ExecutivePanel) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV13_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern")
        End If

        If bDidSomething = True Then
            rc = GetWindowPartInstructionValue_Case417_R66547(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If


        ' The flag is forced to True, so the description literal is appended on every call. That
        ' includes the case where neither helper ran.
        bDidSomething = True

        If bDidSomething Then
            sValue = " Noble Panel Painted White 141"
            rc &= sValue

            ' This log entry records the appended literal and the full rc that results from it.
            AddHistoryLogEntryStandardValueRule(66550, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, " Noble Panel Painted White 141")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Writes the panel size as width, then " X ", then height, choosing which numbered panel to
    ''' read from AssemblyID. The four groups of five IDs do not overlap, so at most one width
    ''' lookup and one height lookup run. The width step replaces rc and throws away any incoming
    ''' text. The quote and " X " separators are added only when PartID is 188. Example: AssemblyID
    ''' 96 with PartID 188, width "30" and height "80" gives 30" X 80". With PartID 188 and an ID
    ''' outside every group, the incoming rc is kept and only the two separators are added to it.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66545(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty

        ' This is the only kind of step in the method that assigns rather than appends. It is
        ' logged as Replaced so the history shows the earlier text was dropped.
        If (AssemblyID = 84) OrElse (AssemblyID = 85) OrElse (AssemblyID = 86) OrElse (AssemblyID = 87) OrElse (AssemblyID = 91) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Width")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(48713, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Width"})
        End If

        If (AssemblyID = 96) OrElse (AssemblyID = 97) OrElse (AssemblyID = 98) OrElse (AssemblyID = 99) OrElse (AssemblyID = 100) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Width")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(48718, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Width"})
        End If

        If (AssemblyID = 101) OrElse (AssemblyID = 102) OrElse (AssemblyID = 103) OrElse (AssemblyID = 104) OrElse (AssemblyID = 105) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Width")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(48723, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Width"})
        End If

        If (AssemblyID = 106) OrElse (AssemblyID = 107) OrElse (AssemblyID = 108) OrElse (AssemblyID = 109) OrElse (AssemblyID = 110) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Width")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(48728, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Width"})
        End If

        If (PartID = 188) Then
            ' The doubled quote makes this literal a quote mark followed by " X ", which marks the
            ' width as inches before the height is added.
            sValue = """ X "
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(48729, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, """" & " X ")
        End If

        ' The height uses the same assembly grouping as the width, so both values come from the
        ' same numbered panel.
        If (AssemblyID = 84) OrElse (AssemblyID = 85) OrElse (AssemblyID = 86) OrElse (AssemblyID = 87) OrElse (AssemblyID = 91) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Height")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(48734, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Height"})
        End If

        If (AssemblyID = 96) OrElse (AssemblyID = 97) OrElse (AssemblyID = 98) OrElse (AssemblyID = 99) OrElse (AssemblyID = 100) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Height")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(48739, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Height"})
        End If

        If (AssemblyID = 101) OrElse (AssemblyID = 102) OrElse (AssemblyID = 103) OrElse (AssemblyID = 104) OrElse (AssemblyID = 105) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Height")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(48752, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Height"})
        End If

        If (AssemblyID = 106) OrElse (AssemblyID = 107) OrElse (AssemblyID = 108) OrElse (AssemblyID = 109) OrElse (AssemblyID = 110) Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Height")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(48761, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Height"})
        End If

        If (PartID = 188) Then
            ' This literal is a single quote mark that closes the height, as on the width side.
            sValue = """"
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(48762, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, """")
        End If


        Return rc

    End Function

    ''' <summary>
    ''' Appends "CUSTOM : " and then the free-text custom panel answer. AssemblyIDs 91, 100, 105 and
    ''' 110 read the sidelite question, and the other sixteen listed IDs read the door-panel
    ''' question. An ID in neither list leaves only the prefix, with nothing after it.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66547(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty

        Dim bDidSomething As Boolean

        ' The flag is always True, so the prefix is added before any assembly check. It is logged
        ' even when no answer text follows it.
        bDidSomething = True

        If bDidSomething Then
            sValue = "CUSTOM : "
            rc &= sValue

            AddHistoryLogEntryStandardValueRule(66546, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "CUSTOM : ")
        End If

        ' These sixteen IDs match the dimension groups in R66545 with the sidelite members left
        ' out. Those members are handled by the next block.
        If (AssemblyID = 84) OrElse (AssemblyID = 85) OrElse (AssemblyID = 86) OrElse (AssemblyID = 87) OrElse (AssemblyID = 96) OrElse (AssemblyID = 97) OrElse (AssemblyID = 98) OrElse (AssemblyID = 99) OrElse (AssemblyID = 101) OrElse (AssemblyID = 102) OrElse (AssemblyID = 103) OrElse (AssemblyID = 104) OrElse (AssemblyID = 106) OrElse (AssemblyID = 107) OrElse (AssemblyID = 108) OrElse (AssemblyID = 109) Then
            sValue = GetWindowQuestionCurrentStringValue(oAttributes, "Door Panel", "Custom Executive Panel")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(66548, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Question String Value (Window)", New String() {"Door Panel", "Custom Executive Panel"})
        End If

        ' These four IDs are the one sidelite member of each dimension group. They read the
        ' sidelite question in place of the door-panel question.
        If (AssemblyID = 91) OrElse (AssemblyID = 100) OrElse (AssemblyID = 105) OrElse (AssemblyID = 110) Then
            sValue = GetWindowQuestionCurrentStringValue(oAttributes, "Sidelite Panel", "Sidelite Custom Executive Panel")
            rc &= sValue

            AddHistoryLogEntryVirtualFunctionRule(66549, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.iValue, "Get Question String Value (Window)", New String() {"Sidelite Panel", "Sidelite Custom Executive Panel"})
        End If


        ' The returned text then has the description literal appended by the calling method.
        Return rc

    End Function


#End Region


#End Region

End Class
