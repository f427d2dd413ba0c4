' Maps a window's hardware and color answers to one color code string for a bill-of-materials
' instruction. Each routine loads a rule ID into a shared BOMRule and reads answers through
' CSRuleVariableValue. When a rule matches, it assigns a code and writes a history log entry for
' that rule. Rules run in a fixed sequence and a later match replaces an earlier one, so order
' decides priority. Case856 builds the rule, window-property and attribute objects once. It then
' hands them, with its running result, to numbered sub-routines that return either that result or
' a replacement.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
       
    ''' <summary>
    ''' Applies three lock-color rules for the 860 model to the incoming value rc and returns it. If
    ''' no rule matches, rc comes back unchanged, so the caller's earlier result survives. A Lock
    ''' Color of "Color Match" defers to the paint setup. With Paint "Interior" or "Yes (Exterior
    ''' and Interior Different)", the Interior Color answer is compared. With "Yes (Exterior and
    ''' Interior Same)", the Paint Color answer is compared instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case860_R87450(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV860, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim hv As String = String.Empty
        ' Each rule loads its own ID into oRule before any answer is read, so the lookups that
        ' follow run under rule 87447 and not under the previous rule.
        oRule.SetMainProperties(87447, 0, 860) 

        ' Matches only this exact answer text; any other lock color skips the block and leaves rc
        ' as it was.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma White" Then

            hv = "BLANC"
            rc = hv

            ' The history entry pairs the rule ID with the value it produced, so the log shows
            ' which rule set the result. It is written only when the rule fires.
            AddHistoryLogEntryStandardValueRule(87447, rc, AssemblyID, InstructionID, , , , , "BLANC")
        End If

        oRule.SetMainProperties(87452, 0, 860) 

        ' OrElse and AndAlso short-circuit, so a direct "Luma Brown" answer skips the paint
        ' lookups, and each Color Match group stops at its first false condition. Example: Lock
        ' Color "Color Match", Paint "Yes (Exterior and Interior Same)" and Paint Color "A-19
        ' gentek commercial brown" fail the first group at the Paint test. They pass the second
        ' group, giving "BRUN".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Brown" _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then

            hv = "BRUN"
            rc = hv

            AddHistoryLogEntryStandardValueRule(87452, rc, AssemblyID, InstructionID, , , , , "BRUN")
        End If

        oRule.SetMainProperties(87453, 0, 860) 

        ' Same structure as the brown rule, using "Luma Black" and "A-23 gentek black". Because
        ' the blocks run in sequence, a match here replaces any value set above with "NOIR".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Black" _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") _
    OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Unit_Answer, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
    AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then

            hv = "NOIR"
            rc = hv

            AddHistoryLogEntryStandardValueRule(87453, rc, AssemblyID, InstructionID, , , , , "NOIR")
        End If


        ' rc is either the caller's incoming value or the code from the last block above that
        ' matched.
        Return rc

    End Function
    ''' <summary>
    ''' Returns the color code for instruction 856 of the given window, or an empty string when no
    ''' rule fires and the series pass does not replace it. Blocks run top to bottom and each match
    ''' overwrites strOut, so later rules take priority over earlier ones.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case856(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim strOut As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing


        'Set our initial objects.
        oWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp

        ' One BOMRule carries the window, its parent wrapping and its grille app for every rule
        ' below; only its main properties change between rules.
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrille

        Dim hv As String = String.Empty
        Dim bResult As Boolean

        ' winProps supplies the answer values and oAttributes the context for other-assembly
        ' lookups. Both are built once here and shared with the series sub-routine.
        Dim winProps As New WindowInfo_WNAIV856(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(87430, 0, 856) 
        ' Fires if Lock Color or Luma Interior Handle Color is "Color Match", or if Lock Type is
        ' neither mortise option. The last condition also holds for any other lock type text,
        ' including an empty one. Many windows therefore hit this rule first and may then be
        ' overwritten by a fixed color further down.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match") _
                    OrElse (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Unit_Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point") _
                    AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Unit_Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point"))
        If bResult Then
            ' Takes the value of the Unit assembly's Interior Frame Color instruction, so here the
            ' lock color follows the frame color instead of a fixed code.
            hv = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Interior Frame Color")

            strOut = hv
            ' Uses the virtual-function log variant, which records the routine name and its two
            ' arguments instead of a literal value.
            AddHistoryLogEntryVirtualFunctionRule(87430, hv, AssemblyID, InstructionID, , , , , "Get Other Assembly Instruction Value", "Unit", "Interior Frame Color")
        End If


        oRule.SetMainProperties(87432, 0, 856) 
        ' Any of these white interior handle answers or white-interior lock color answers yields
        ' "BLANC", replacing a frame-color value stored by rule 87430.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.None, "Color / Finish", "Interior Handle Color")) = "White (2Plus2 #137)") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.None, "Color / Finish", "Interior Handle Color")) = "White (K-1285)") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "White ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Black Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brown Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro White Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext White Int") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brown Ext White Int")
        If bResult Then
            hv = "BLANC"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(87432, hv, AssemblyID, InstructionID, , , , , "BLANC")
        End If


        oRule.SetMainProperties(87433, 0, 856) 
        ' Only the two Commercial Brown interior handle answers set "BRUN". A later lock-color
        ' rule that also matches still replaces it.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.None, "Color / Finish", "Interior Handle Color")) = "Commercial Brown (A19)") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV6_ColorFinish_InteriorHandleColorAnswer, RuleSections.None, "Color / Finish", "Interior Handle Color")) = "Commercial Brown (K-7390)")
        If bResult Then
            hv = "BRUN"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(87433, hv, AssemblyID, InstructionID, , , , , "BRUN")
        End If


        oRule.SetMainProperties(70055, 0, 856) 
        ' Example: Lock Color "Brass" with a Lock Type other than the two mortise options first
        ' makes rule 87430 fire and store the frame color. This rule then replaces that value with
        ' "LAITON".
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brass") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brass Plated")
        If bResult Then
            hv = "LAITON"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(70055, hv, AssemblyID, InstructionID, , , , , "LAITON")
        End If


        oRule.SetMainProperties(70056, 0, 856) 
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brushed Chrome") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brushed Chrome")
        If bResult Then
            hv = "CHROME"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(70056, hv, AssemblyID, InstructionID, , , , , "CHROME")
        End If


        oRule.SetMainProperties(70057, 0, 856) 
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Oil Rubbed Bronze") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze")
        If bResult Then
            hv = "BRONZE"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(70057, hv, AssemblyID, InstructionID, , , , , "BRONZE")
        End If


        oRule.SetMainProperties(70058, 0, 856) 
        ' This is the last fixed-color rule in the routine, so its match wins over every earlier
        ' block before the series check.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Satin Nickel") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle") _
                OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Satin Nickle")
        If bResult Then
            hv = "NICKEL"

            strOut = hv
            AddHistoryLogEntryStandardValueRule(70058, hv, AssemblyID, InstructionID, , , , , "NICKEL")
        End If

        ' Series 18 gets a further pass that receives the current strOut and may keep or replace
        ' it. For any other series, the value from the rules above is returned as is.
        bResult = (winProps.iSeriesID = 18)
        If bResult Then
            strOut = GetWindowInstructionValue_Case856_R87456(AssemblyID, InstructionID, strOut, oRule, winProps, oAttributes)
        End If


        Return strOut
    End Function

    ''' <summary>
    ''' Chooses a door-type sub-routine from the Complete Door answer and threads rc through it. If
    ''' the answer is neither listed text, rc is returned unchanged. The two texts differ, so a
    ''' single answer value can send control down at most one branch.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case856_R87456(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV856, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' The rule ID is loaded before the Complete Door answer is read, so that lookup runs under
        ' rule 87457.
        oRule.SetMainProperties(87457, 0, 0) 
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CompleteDoorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV8_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then

            ' The sub-routine receives the shared oRule, winProps and oAttributes plus the current
            ' rc, and its return becomes the new result.
            rc = GetWindowInstructionValue_Case856_R87457(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        ' The rule ID is reloaded here whether or not the first branch ran, so this check always
        ' runs under rule 87458.
        oRule.SetMainProperties(87458, 0, 0) 
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CompleteDoorAnswer", RuleVariableTypes.Unit_Answer, winProps.QV8_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then

            rc = GetWindowInstructionValue_Case856_R87458(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If


        ' rc holds the value from whichever door branch ran, or the caller's value if neither did.
        Return rc
    End Function


End Class
