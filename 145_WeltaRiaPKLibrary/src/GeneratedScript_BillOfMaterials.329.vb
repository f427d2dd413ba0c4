' Works out the text value of one bill-of-materials instruction (case 860) for a window by running
' a fixed series of rules against the window's question answers. The main function builds one
' BOMRule and one WindowInfo_WNAIV860 and hands both to every rule, re-stamping the rule's number
' before each one. Each rule whose condition holds replaces the result and writes a history entry,
' so the last matching rule in source order wins. For windows in iSeries 18, the result so far is
' passed through a second layer keyed on the Complete Door answer, which can overwrite it again.
Imports ZALDETIA.Contracts.NCSInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the instruction value chosen by the rules below, or String.Empty when none match.
    ''' Rules are evaluated in a fixed order and none of them stops the rest, so reordering the
    ''' blocks changes which value wins.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case860(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Integer) As String

        ' Assigning the function name gives a defined empty result if no rule matches. It also
        ' serves as the running value that later rules overwrite.
        GetWindowInstructionValue_Case860 = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp

        ' One rule object is shared by every rule in this function and by the helpers it calls. It
        ' carries the window, its wrapping and its grille app into each CSRuleVariableValue
        ' lookup.
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrille

        Dim sValue As String = String.Empty

        Dim bCondition As Boolean
        ' wi supplies the question answers that the conditions test. oAttributes identifies this
        ' window and assembly for the cross-assembly lookup and is passed on to the iSeries
        ' helpers.
        Dim wi As New WindowInfo_WNAIV860(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' SetMainProperties is called again before every rule so that the lookups and history
        ' entries that follow are tied to the current rule's number (87435 here), not the previous
        ' rule's.
        oRule.SetMainProperties(87435, 0, 860, 0, 0, 0) '['10-2-Interior', 'Same As Exterior (Low Lead Paint Options)', InstructionID: 87435 ]

        ' Each condition is an OR chain: a later test runs only while bCondition is still False,
        ' so the first true test ends the chain and skips the remaining lookups.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Color Match")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, wi.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior")
        End If
        If (Not bCondition) Then
            ' This last alternative is true for any lock type other than the two mortise types,
            ' including an empty answer. Example: lock type "Mortise One Point" with lock color
            ' "Brass" fails all five tests, so no frame color is copied here; the Brass rule
            ' further down then supplies "LAITON".
            bCondition = (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Text, wi.QV4_Hardware_LockTypeAnswer, RuleSections.Questions, "Hardware", "Lock Type")) = "Mortise One Point") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Text, wi.QV4_Hardware_LockTypeAnswer, RuleSections.Questions, "Hardware", "Lock Type")) = "Mortise Two Point"))
        End If
        If (bCondition) Then
            ' Copies the value already worked out for the "Interior Frame Color" instruction of
            ' the "Unit" assembly instead of using a fixed code.
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Interior Frame Color")
            GetWindowInstructionValue_Case860 = sValue
            ' Logs the match against rule 87435, recording the copied value and the source
            ' assembly and instruction names for the history.
            AddHistoryLogEntryVirtualFunctionRule(87435, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "Get Other Assembly Instruction Value", "Unit", "Interior Frame Color")
        End If


        ' Runs whether or not the previous rule matched; a match here replaces any frame color
        ' copied above.
        oRule.SetMainProperties(87426, 0, 860, 0, 0, 0) '["5-14-Interior Handle Color", "White (2Plus2 #137)", InstructionID: 87426 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Text, wi.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Handle Color")) = "White (2Plus2 #137)")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "White ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Black Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Brown Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Contemporary White Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro White Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Black Ext White Int")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Brown Ext White Int")
        End If
        If (bCondition) Then
            sValue = "BLANC"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(87426, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "BLANC")
        End If


        ' Example of last-match-wins: lock color "White ext White Int" with interior handle color
        ' "Commercial Brown (A19)" first sets "BLANC", then this rule overwrites it with "BRUN".
        ' Both history entries are written.
        oRule.SetMainProperties(87428, 0, 860, 0, 0, 0) '["5-16-Interior Handle Color", "Commercial Brown (A19)", InstructionID: 87428 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Text, wi.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Handle Color")) = "Commercial Brown (A19)")
        If (bCondition) Then
            sValue = "BRUN"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(87428, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "BRUN")
        End If


        ' The lock-color rules below test the same answer against different lists of strings, so
        ' each list is one family of lock colors mapped to a single code.
        oRule.SetMainProperties(70690, 0, 860, 0, 0, 0) '["b.1-x-Interior Lock Color", "Brass", InstructionID: 70690 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Brass")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Brass Plated")
        End If
        If (bCondition) Then
            sValue = "LAITON"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(70690, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "LAITON")
        End If


        ' Both the plain and "Euro" names for brushed chrome map to "CHROME".
        oRule.SetMainProperties(70691, 0, 860, 0, 0, 0) '["b.1-y-Interior Lock Color", "Brushed Chrome", InstructionID: 70691 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Brushed Chrome")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Brushed Chrome")
        End If
        If (bCondition) Then
            sValue = "CHROME"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(70691, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "CHROME")
        End If


        ' Three lock-color names map to "BRONZE"; a match replaces anything set by the
        ' handle-color rules above.
        oRule.SetMainProperties(70692, 0, 860, 0, 0, 0) '["b.1-z-Interior Lock Color", "Oil Rubbed Bronze", InstructionID: 70692 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Oil Rubbed Bronze")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze")
        End If
        If (bCondition) Then
            sValue = "BRONZE"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(70692, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "BRONZE")
        End If


        ' The comparisons are exact string matches, so each alternative must equal the stored
        ' answer text exactly, including the differing spellings used here.
        oRule.SetMainProperties(70693, 0, 860, 0, 0, 0) '["b.1-10-Interior Lock Color", "Satin Nickle", InstructionID: 70693 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Satin Nickel")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Contemporary Satin Nickle")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Text, wi.QV2_Hardware_LockColorAnswer, RuleSections.Questions, "Hardware", "Lock Color")) = "Euro Satin Nickle")
        End If
        If (bCondition) Then
            sValue = "NICKEL"
            GetWindowInstructionValue_Case860 = sValue
            AddHistoryLogEntryStandardValueRule(70693, GetWindowInstructionValue_Case860, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "NICKEL")
        End If

        ' This instruction is keyed to an iSeries - not to a table or workfile.
        bCondition = (wi.iSeriesID = 18)
        ' Only iSeries 18 gets the extra door-based rules. Every other series keeps the value
        ' chosen above.
        If (bCondition) Then
            ' The helper receives the current result ByVal and returns either that value unchanged
            ' or a replacement, which is assigned back here.
            GetWindowInstructionValue_Case860 = GetWindowInstructionValue_Case860_R87448(AssemblyID, InstructionID, GetWindowInstructionValue_Case860, oRule, wi, oAttributes)
        End If

        ' At this point the value is String.Empty, a copied frame color or a fixed code from the
        ' last rule that matched.
        Return GetWindowInstructionValue_Case860

    End Function

    ''' <summary>
    ''' Picks a sub-rule set from the Complete Door answer and threads rc through it. Both branches
    ''' test the same answer against different strings, and rc comes back unchanged when neither
    ''' matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case860_R87448(ByVal AssemblyID As Int32, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV860, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Unlike the other rules, this selector rule is stamped with 0 in the third position
        ' rather than 860.
        oRule.SetMainProperties(87449, 0, 0, 0, 0, 0) '['1-1-Std/Std', 'Complete Door (2 Sets of Panel)', InstructionID: 87449 ]
        ' "Complete Door (2 Sets of Panel)" routes to the handle-color rules in
        ' GetWindowInstructionValue_Case860_R87449.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CompleteDoorAnswer", RuleVariableTypes.Text, winProps.QV8_Frame_CompleteDoorAnswer, RuleSections.Questions, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")

        If (bCondition) Then
            ' rc is replaced only by what the sub-rule set returns, which includes the incoming
            ' value when none of its rules match.
            rc = GetWindowInstructionValue_Case860_R87449(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        ' The second branch is checked independently; its result, if taken, comes from
        ' GetWindowInstructionValue_Case860_R87450.
        oRule.SetMainProperties(87450, 0, 0, 0, 0, 0) '['1-2-Std/Std', 'Half Door (1 Set of Panel)', InstructionID: 87450 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CompleteDoorAnswer", RuleVariableTypes.Text, winProps.QV8_Frame_CompleteDoorAnswer, RuleSections.Questions, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)")

        If (bCondition) Then
            rc = GetWindowInstructionValue_Case860_R87450(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Returns the possibly updated rc so the caller can store it as the final instruction
        ' value.
        Return rc

    End Function

    ''' <summary>
    ''' Maps the "Luma Interior Handle Color" answer to a handle color code for complete doors. An
    ''' explicit colour gives its code directly. "Color Match" takes its code from the paint answers
    ''' instead, and rc keeps the incoming value when nothing matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case860_R87449(ByVal AssemblyID As Int32, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV860, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty


        ' A plain "White" answer gives "BLANC" and replaces whatever the main function chose.
        oRule.SetMainProperties(87446, 0, 860, 0, 0, 0) '["b.2-10-Interior Handle Color", "White", InstructionID: 87446 ]
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "White")
        If (bCondition) Then
            sValue = "BLANC"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87446, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "BLANC")
        End If


        oRule.SetMainProperties(87451, 0, 860, 0, 0, 0) '['b.2-11-Interior Handle Color', "Brown", InstructionID: 87451 ]
        ' The three "Color Match" alternatives below look up the colour in the place the Paint
        ' answer points to: "Interior" and "Different" use Interior Color, while "Same" uses Paint
        ' Color.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Brown")
        If (Not bCondition) Then
            ' Example: handle "Color Match", paint "Interior", interior color "A-19 gentek
            ' commercial brown" makes this test true, so rc becomes "BRUN". The same answers with
            ' "A-23 gentek black" fail here and match the black rule below instead.
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        End If
        If (Not bCondition) Then
            ' When exterior and interior are painted the same, the colour comes from the Paint
            ' Color answer rather than Interior Color.
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        End If
        If (bCondition) Then
            sValue = "BRUN"
            rc = sValue
            ' The history entry records rule 87451 and the value it set.
            AddHistoryLogEntryStandardValueRule(87451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "BRUN")
        End If


        ' Black follows the same pattern as brown: an explicit "Black", or "Color Match" where the
        ' applicable colour answer is "A-23 gentek black".
        oRule.SetMainProperties(87429, 0, 860, 0, 0, 0) '['b.2-14-Interior Handle Color', "Black", InstructionID: 87429 ]
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Black")
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        End If
        If (Not bCondition) Then
            ' Example: handle "Color Match", paint "Yes (Exterior and Interior Same)", paint color
            ' "A-23 gentek black" fails both earlier rules and matches here, so rc becomes "NOIR".
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Questions, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        End If
        If (Not bCondition) Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Questions, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.Questions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Questions, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        End If
        If (bCondition) Then
            sValue = "NOIR"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87429, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Updated, BomHistoryTargets.Sequence, "NOIR")
        End If

        ' When none of the three rules matched, rc is the value passed in, so the colour chosen in
        ' the main function survives.
        Return rc

    End Function
End Class
