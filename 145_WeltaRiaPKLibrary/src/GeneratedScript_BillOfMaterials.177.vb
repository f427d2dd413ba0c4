' Computes cutlist instruction value strings for bill-of-materials rules under algorithm cases 616
' and 909, built from fixed codes chosen by product type and questionnaire answers. Every step
' that sets or extends the value also records a history entry with its rule number, the action
' (SimpleMove when replacing, AppendToIntradelimitedList when appending) and the literal used.
' Before a questionnaire answer is read, oRule.SetMainProperties is called with that rule's
' number, so CSRuleVariableValue evaluates under it. The case 616 functions receive the rule and
' window properties from their caller, while the case 909 function builds its own rule and
' properties from a window.
Imports ZALDETIA.DataServices
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Functions for the case 616, Instruction Value Algorithm types "
    ''' <summary>
    ''' Concatenates, in order: 78F; 2 for non-patio or 6 for patio; 15-01-8; S for a Steel slab or
    ''' C for Fiberglass, with nothing added for any other answer; then a final S. For example, a
    ''' non-patio Steel unit gives 78F215-01-8SS, and a patio Fiberglass unit gives 78F615-01-8CS.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case616_R65058(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV616, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strInstVal As String = String.Empty
        If True Then
            strInstVal = "78F"
            ' This replaces whatever rc the caller passed in, and every later step appends to it.
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(65057, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "78F")
        End If

        ' The two product-type checks are complementary, so exactly one of 2 or 6 is appended.
        If winProps.iPType <> ProductTypes.Patio Then
            strInstVal = "2"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65059, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "2")
        End If

        If winProps.iPType = ProductTypes.Patio Then
            strInstVal = "6"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65060, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "6")
        End If

        If True Then
            strInstVal = "15-01-8"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65061, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "15-01-8")
        End If

        ' The rule number is set before the answer is read, so the lookup runs under 65062; 65063
        ' repeats this for the Fiberglass check.
        oRule.SetMainProperties(65062, 0, 616, 0, 0, 0)
        ' Steel and Fiberglass are exact string matches on the same answer, so at most one of S or
        ' C is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Introduction, "Unit Type", "Slab Material")) = "Steel" Then
            strInstVal = "S"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65062, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "S")
        End If

        oRule.SetMainProperties(65063, 0, 616, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.Introduction, "Unit Type", "Slab Material")) = "Fiberglass" Then
            strInstVal = "C"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65063, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "C")
        End If

        ' This trailing S is added unconditionally, so a Steel slab ends in SS.
        If True Then
            strInstVal = "S"
            rc = rc & strInstVal
            AddHistoryLogEntryStandardValueRule(65064, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToIntradelimitedList, BomHistoryTargets.Cutlist, "S")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with the current assembly's Glass Moulding Exterior Code only for the listed
    ''' assembly IDs; for any other ID, the rc passed in is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case616_R81251(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV616, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim strInsVal As String = String.Empty
        ' The list covers 223, 225 to 228, 233, 280 to 288 and 298 to 333; 289 to 297 are not in
        ' it.
        If ((AssemblyID = 223) Or (AssemblyID = 280) Or (AssemblyID = 281) Or (AssemblyID = 283) Or (AssemblyID = 282) Or (AssemblyID = 284) Or
            (AssemblyID = 285) Or (AssemblyID = 286) Or (AssemblyID = 287) Or (AssemblyID = 288) Or (AssemblyID = 225) Or (AssemblyID = 299) Or
            (AssemblyID = 298) Or (AssemblyID = 300) Or (AssemblyID = 301) Or (AssemblyID = 302) Or (AssemblyID = 303) Or (AssemblyID = 304) Or
            (AssemblyID = 305) Or (AssemblyID = 306) Or (AssemblyID = 226) Or (AssemblyID = 307) Or (AssemblyID = 308) Or (AssemblyID = 309) Or
            (AssemblyID = 310) Or (AssemblyID = 311) Or (AssemblyID = 312) Or (AssemblyID = 313) Or (AssemblyID = 314) Or (AssemblyID = 315) Or
            (AssemblyID = 227) Or (AssemblyID = 316) Or (AssemblyID = 317) Or (AssemblyID = 319) Or (AssemblyID = 318) Or (AssemblyID = 320) Or
            (AssemblyID = 321) Or (AssemblyID = 322) Or (AssemblyID = 323) Or (AssemblyID = 324) Or (AssemblyID = 228) Or (AssemblyID = 325) Or
            (AssemblyID = 326) Or (AssemblyID = 327) Or (AssemblyID = 328) Or (AssemblyID = 329) Or (AssemblyID = 330) Or (AssemblyID = 331) Or
            (AssemblyID = 332) Or (AssemblyID = 333) Or (AssemblyID = 233)) Then

            ' The value is looked up through oAttributes in the Current Assembly context, and the
            ' history entry records it as a virtual-function rule with the same arguments.
            strInsVal = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Exterior Code")
            rc = strInsVal
            AddHistoryLogEntryVirtualFunctionRule(81249, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Exterior Code")
        End If
        Return rc
    End Function
#End Region

#Region " Functions for the case 909, Instruction Value Algorithm types "
    ''' <summary>
    ''' Starts with PVC and overwrites it with ALU, PVC-M, PVC-W or NONE when the glass moulding
    ''' answer equals the matching text. For patio products the sidelite question is checked, and
    ''' for others the door panel question. One answer can equal only one text, so at most one
    ''' override applies; for example, a non-patio door answering Contemporary PVC yields PVC-M.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case909(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
        Dim rc As String = String.Empty
        Dim oParentWindowCopy As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrapping = oParentWindowCopy.ParentWrapping
        oGrilleapp = oParentWindowCopy.Grilleapp
        ' The rule is filled with the window, its wrapping and its grille app before any rule
        ' variable is evaluated against it.
        Dim oRule As New BOMRule
        oRule.Window = oParentWindowCopy
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim strInstVal As String = String.Empty
        ' winProps, built from the same window, supplies the product type and both glass moulding
        ' answers read below.
        Dim winProps As WindowInfo_WNAIV909 = New WindowInfo_WNAIV909(oParentWindowCopy)

        If True Then
            strInstVal = "PVC"
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(71644, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "PVC")
        End If

        oRule.SetMainProperties(71645, 0, 909, 0, 0, 0)
        ' The empty If and ElseIf branches act as the no-match cases. For a non-patio unit, the If
        ' absorbs any door answer other than the target text; for a patio unit, the ElseIf absorbs
        ' any sidelite answer other than it. So the Else runs only on a match, and AndAlso means
        ' only the question relevant to the product type is evaluated.
        If winProps.iPType <> ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Introduction, "Door Panel", "Glass Moulding")) <> "PVC Interior / Aluminum Ext" Then
        ElseIf winProps.iPType = ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Introduction, "Sidelite Panel", "Sidelite Glass Moulding")) <> "PVC Interior / Aluminum Ext" Then

        Else
            strInstVal = "ALU"
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(71645, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "ALU")
        End If


        oRule.SetMainProperties(76678, 0, 909, 0, 0, 0)
        ' This is the same pattern with the patio test first; branch order does not change the
        ' outcome, since the two product-type tests exclude each other.
        If winProps.iPType = ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Introduction, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Contemporary PVC" Then
        ElseIf winProps.iPType <> ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Introduction, "Door Panel", "Glass Moulding")) <> "Contemporary PVC" Then

        Else
            strInstVal = "PVC-M"
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(76678, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "PVC-M")
        End If

        oRule.SetMainProperties(81188, 0, 909, 0, 0, 0)
        If winProps.iPType = ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Introduction, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Stainable Woodgrain Glass Moulding" Then
        ElseIf winProps.iPType <> ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Introduction, "Door Panel", "Glass Moulding")) <> "Stainable Woodgrain Glass Moulding" Then

        Else
            strInstVal = "PVC-W"
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(81188, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "PVC-W")
        End If

        ' Each override is a SimpleMove that replaces rc rather than appending to it.
        oRule.SetMainProperties(71646, 0, 909, 0, 0, 0)
        If winProps.iPType = ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Introduction, "Sidelite Panel", "Sidelite Glass Moulding")) <> "No Glass Moulding" Then
        ElseIf winProps.iPType <> ProductTypes.Patio AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Introduction, "Door Panel", "Glass Moulding")) <> "No Glass Moulding" Then

        Else
            strInstVal = "NONE"
            rc = strInstVal
            AddHistoryLogEntryStandardValueRule(71646, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleMove, BomHistoryTargets.Cutlist, "NONE")
        End If

        ' Returns PVC when the relevant answer matched none of the override texts.
        Return rc
    End Function
#End Region
End Class
