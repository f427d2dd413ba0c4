' Builds bill-of-materials name strings for two window line-item cases by testing configuration
' answers against fixed text values and joining code fragments. Each function wraps the source
' window, its parent wrapping and its grille app in one BOMRule. Before each test it calls
' SetMainProperties with a rule number, so CSRuleVariableValue and the history entry refer to the
' same rule. Rules run top to bottom: a CreateTextValue rule assigns a new string and discards
' anything built earlier, while an AppendTextValue rule adds to it, so rule order decides the
' result. Case587 also hands the current string to helper functions that return its replacement.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials


Imports WeltaRia.PKLibrary.PKSupportFunctions
Imports WeltaRia.PKCommonUtilities

Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    REM ==================================================================================================
    REM  WINDOW LINE ITEMS
    REM ==================================================================================================
    REM  START Methods
    REM  ASSEMBLY M11 - [Unit Type]-[Frame]-[Sill Template]-[Thermal Break Color]-[Exterior Color]-[Interior Color]-[Latch Finish]
    REM  ASSEMBLY MBO1 - [Breakout Type]-[Frame]-[Sill Template]-[Thermal Break Color]-[Exterior Color]-[Interior Color]-[Latch Finish]
    REM ==================================================================================================
    REM  END Methods
    Private Function GetWindowInstructionValue_Case693(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        ' Case 693 returns String.Empty when no rule below matches. SourceWindow must not be
        ' Nothing, since its members are read at once.
        Dim strReturn As String = String.Empty
        Dim pWin As AWindow
        Dim pParentWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pWin = SourceWindow
        pParentWrap = pWin.ParentWrapping
        pGrilleApp = pWin.Grilleapp

        ' One BOMRule is reused for every check; its window, wrapping and grille app context stays
        ' fixed while only the main properties change from rule to rule.
        Dim rle As New BOMRule()
        rle.Window = pWin
        rle.Wrapping = pParentWrap
        rle.GrilleApp = pGrilleApp
        ' Scratch holder for the fragment of the rule that just matched; strReturn is the value
        ' that accumulates and is returned.
        Dim snSectionPrefix As String = String.Empty

        REM ==================================================================================================
        REM ==================================================================================================
        REM ASSEMBLY: M11 PREFIX TYPE
        REM REAR RAIL SINGLE HUNG (REG)
        REM STANDARD FIXED SASH (REG/REG/REG/REG )
        REM Begin Custom Script
        REM PREFIX CONTROL
        REM BEGIN WINDOW INFO ASSIGNMENT BLOCK M11 CONTROL 60367  
        Dim pWinInfo693 As New WindowInfo_WNAIV693(pWin)

        ' Rule number 60367 is set before the test and is also passed as the history entry id,
        ' which keeps the rule context and the log in step.
        rle.SetMainProperties(60367, , 693) ' BOM M11 - PREFIX TYPE
        ' Sill types Standard and Granite both give REG. OrElse stops after the first comparison
        ' when the answer is Standard. The doubled quote in the Granite literal is VB escaping for
        ' a quote character inside the string.
        If CSRuleVariableValue(rle, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Standard" OrElse _
           CSRuleVariableValue(rle, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Granite (7 1/4"" only)" Then
            snSectionPrefix = "REG" : strReturn = snSectionPrefix
            ' The log receives the full string after this step, and the fragment is passed
            ' separately as the last argument.
            AddHistoryLogEntryStandardValueRule(60367, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "REG")
        End If

        REM ==================================================================================================
        rle.SetMainProperties(60368, , 693) ' BOM M11 - PREFIX TYPE
        ' This rule tests a different question from the sill rules, so it can match together with
        ' one of them. Because it assigns rather than appends, OUT replaces an earlier REG, and a
        ' later COM or LP replaces OUT.
        If CSRuleVariableValue(rle, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV4_UnitType_SwingOrientationAnswer, RuleSections.Window, "Unit Type", "Swing Orientation")) = "Outswing" Then
            snSectionPrefix = "OUT" : strReturn = snSectionPrefix
            AddHistoryLogEntryStandardValueRule(60368, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "OUT")

        End If

        REM ==================================================================================================
        rle.SetMainProperties(60372, , 693) ' BOM M11 - PREFIX TYPE
        ' Example: sill Handicapped with swing Outswing gives OUT at the previous rule, then COM
        ' here.
        If CSRuleVariableValue(rle, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Handicapped" Then
            snSectionPrefix = "COM" : strReturn = snSectionPrefix
            AddHistoryLogEntryStandardValueRule(60372, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "COM")
        End If

        REM ==================================================================================================
        rle.SetMainProperties(60366, , 693) ' BOM M11 - PREFIX TYPE
        ' Each sill rule tests the same question for a different answer text, and each assigns its
        ' own prefix.
        If CSRuleVariableValue(rle, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Low Profile Sill" Then
            snSectionPrefix = "LP" : strReturn = snSectionPrefix
            AddHistoryLogEntryStandardValueRule(60366, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "LP")
        End If

        REM ==================================================================================================
        rle.SetMainProperties(60370, , 693) ' BOM M9 - PREFIX THERMAL BREAK COLOR

        ' Thermal break colour is appended rather than assigned, so it follows whatever prefix
        ' survived the rules above. Example: a Handicapped sill with Standard Grey gives COM and
        ' then COM-GR. With no prefix match the result is only the colour fragment, such as -BK.
        If CSRuleVariableValue(rle, New RuleVariable("QV5_Frame_ThermalBreakColorAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV5_Frame_ThermalBreakColorAnswer, RuleSections.Window, "Frame", "Thermal Break Color")) = "Black Thermal Break" Then
            snSectionPrefix = "-BK" : strReturn &= snSectionPrefix
            ' AppendTextValue marks this log entry as an addition to the existing name rather than
            ' a new one.
            AddHistoryLogEntryStandardValueRule(60370, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.AppendTextValue, BomHistoryTargets.Name, "-BK")
        End If
        REM ==================================================================================================
        rle.SetMainProperties(60369, , 693) ' BOM M9 - PREFIX THERMAL BREAK COLOR
        ' The grey rule tests for a different answer text than the black rule, and it likewise
        ' appends its fragment.
        If CSRuleVariableValue(rle, New RuleVariable("QV5_Frame_ThermalBreakColorAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo693.QV5_Frame_ThermalBreakColorAnswer, RuleSections.Window, "Frame", "Thermal Break Color")) = "Standard Grey" Then
            snSectionPrefix = "-GR" : strReturn &= snSectionPrefix
            AddHistoryLogEntryStandardValueRule(60369, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.AppendTextValue, BomHistoryTargets.Name, "-GR")
        End If
        REM END PREFIX CONTROL
        REM End Custom Script


        REM RETURN STATEMENT MUST BE SET IF 
        REM RETURNING ANY VALUE OTHER THAN
        REM EMPTY STRING
        Return strReturn
        REM ====================================================================================
        REM  End: Script BODY
        REM ====================================================================================
    End Function

    ''' <summary>
    ''' Case 587 starts every result with H and then lets the glazing and glass-family rules below
    ''' extend or replace it. The last rule that sets the string determines what is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String


        Dim strReturn As String = String.Empty
        Dim pWin As AWindow
        Dim pParentWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing
        pWin = SourceWindow
        pParentWrap = pWin.ParentWrapping
        pGrilleApp = pWin.Grilleapp

        Dim rle As New BOMRule()
        rle.Window = pWin
        rle.Wrapping = pParentWrap
        rle.GrilleApp = pGrilleApp
        Dim snSectionPrefix As String = String.Empty

        REM Body Line Item Window Code 
        REM RULE LIBARARY IF GLASS BAND RADIO BUTTON CONTROL  CONTROL 587 
        Dim pGrlInfo587 As New GrilleAppInfo_WNAIV587(pGrilleApp)
        ' The window info is read by the conditions below. The grille app info is only handed on
        ' to the helper functions.
        Dim pWinInfo587 As New WindowInfo_WNAIV587(pWin)
        ' ValRule460206 is built from the source window and assembly and is used here only as an
        ' argument to each helper.
        Dim ValRule460206 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' This block always runs, so H is the starting value for every later rule. It is logged
        ' under rule 48263 without a preceding SetMainProperties call.
        If True Then
            snSectionPrefix = "H" : strReturn = snSectionPrefix : AddHistoryLogEntryStandardValueRule(48263, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "H")
        End If
        ' SetMainProperties here takes only the rule number, unlike rule 74867 and the rules in
        ' case 693, which also pass the case number.
        rle.SetMainProperties(70376)
        ' The product type chooses which question is read: for pnProductAlLoc the sidelite glazing
        ' method, otherwise the door panel glazing method. Either way, a double or triple sealed
        ' unit selects rule 70376.
        If (pWinInfo587.iPType <> ProductTypes.pnProductAlLoc AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit") OrElse _
           (pWinInfo587.iPType <> ProductTypes.pnProductAlLoc AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit") OrElse _
           (pWinInfo587.iPType = ProductTypes.pnProductAlLoc AndAlso CSRuleVariableValue(rle, New RuleVariable("QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Double Sealed Unit") OrElse _
           (pWinInfo587.iPType = ProductTypes.pnProductAlLoc AndAlso CSRuleVariableValue(rle, New RuleVariable("QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit") Then
            ' The helper receives the current string, and its return value replaces strReturn, so
            ' the helper decides whether H is kept. The same pattern holds for the two helpers
            ' below.
            strReturn = GetWindowInstructionValue_Case587_R70376(AssemblyID, InstructionID, strReturn, rle, pGrlInfo587, pWinInfo587, ValRule460206)
        End If
        REM ==================================================================================================
        REM END BRANCH CONTROL
        REM MISCELLANEOUS PRODUCT SUBASSEMBLY M12 CONTROL
        rle.SetMainProperties(70373)
        ' Rule 70373 needs the Standard Complete Line glass family together with one of five vent
        ' glazing methods. Unlike the neighbouring rules, it does not check the product type.
        If (CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Clear Vent") OrElse _
           (CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent") OrElse _
           (CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Elevation Vent") OrElse _
           (CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Georgian Grills") OrElse _
           (CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Rectangular Grills") Then
            ' Passing strReturn lets this helper build on whatever rule 70376 produced, or on
            ' plain H if that rule did not match.
            strReturn = GetWindowInstructionValue_Case587_R70373(AssemblyID, InstructionID, strReturn, rle, pGrlInfo587, pWinInfo587, ValRule460206)
        End If
        REM ==================================================================================================
        rle.SetMainProperties(70379)
        ' Only products other than pnProductAlLoc with the mini-blind glazing method reach rule
        ' 70379.
        If pWinInfo587.iPType <> ProductTypes.pnProductAlLoc AndAlso CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
            ' As with the helpers above, whatever this helper returns becomes the new strReturn.
            strReturn = GetWindowInstructionValue_Case587_R70379(AssemblyID, InstructionID, strReturn, rle, pGrlInfo587, pWinInfo587, ValRule460206)
        End If
        REM ==================================================================================================
        REM BEGIN ONE WINDOW AT A TIME CONTROL
        rle.SetMainProperties(74867, , 587)
        ' Half moon glazing with Georgian grills in the Standard Complete Line family matches rule
        ' 74867, which is checked last.
        If CSRuleVariableValue(rle, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Half Moon With Georgian Grills" AndAlso CSRuleVariableValue(rle, New RuleVariable("QV15_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, pWinInfo587.QV15_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line" Then
            ' The complete code is assigned, not appended, so it replaces H and anything the
            ' helpers returned.
            snSectionPrefix = "H22X10HM-DT-CL-1-G1-WW-K" : strReturn = snSectionPrefix
            ' The history entry logs the full code as both the resulting string and the fragment,
            ' since this rule creates the whole name.
            AddHistoryLogEntryStandardValueRule(74867, strReturn, AssemblyID, InstructionID, , , BomHistoryActions.CreateTextValue, BomHistoryTargets.Name, "H22X10HM-DT-CL-1-G1-WW-K")
        End If
        REM END ONE WINDOW AT A TIME CONTROL
        REM ==================================================================================================
        REM RETURN STATEMENT MUST BE SET IF 
        REM RETURNING ANY VALUE OTHER THAN
        REM EMPTY STRING
        Return strReturn
        REM ====================================================================================
        REM  End: Script BODY
        REM ====================================================================================
    End Function

End Class
