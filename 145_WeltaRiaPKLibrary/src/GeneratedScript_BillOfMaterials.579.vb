' Works out one window part's instruction value as a chain of rules. Each rule tests configuration
' answers on the window and, when the test passes, hands off to a deeper rule function. Every
' function takes the current result rc by value and returns it, so a value only survives if each
' caller assigns the return back to rc; a function whose tests all fail hands rc back unchanged.
' Before each test the shared oRule is re-pointed with SetMainProperties to the rule number being
' checked, and CSRuleVariableValue reads every answer through that object. Leaf functions build
' the value from the current assembly's "Exterior Frame Color" instruction and record each step in
' the BOM history log.
Imports System.Text.RegularExpressions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Top-level sequence for this case: five rule blocks run in a fixed order, and each one that
    ''' passes replaces rc with its sub-rule's return. The blocks are not exclusive, so order
    ''' decides the final value. For example, with paint "Exterior", rule 72405 fires and then rule
    ''' 89267 fires too, because paint is not "Interior". The later return becomes rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72404(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Exterior: Set Part Color
        oRule.SetMainProperties(72411, 0, 0, 0, 0, 0)
        ' The call just above ties the following answer lookups to rule 72411. The same oRule
        ' object is re-pointed before every block, so each block's checks run under its own rule
        ' number.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then        'Set paint color to match exterior window color (link variables need to be used in order to sync Qty, Matl and Finish)
            rc = GetWindowPartInstructionValue_Case267_R72411(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Exterior: Set Part Color
        oRule.SetMainProperties(72405, 0, 0, 0, 0, 0)
        ' The same paint answer is looked up three times, and any of the three values fires the
        ' rule. None of them equals the "Yes (Exterior and Interior Same)" value tested for 72411,
        ' so that block and this one never both fire.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "Exterior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "Interior" Then        'Set paint color (Exterior and Interior Same)
            rc = GetWindowPartInstructionValue_Case267_R72405(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Interior: Set Part Color
        oRule.SetMainProperties(89267, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (lock color is none of the three
        ' black-black values AndAlso paint = "Interior") OrElse paint <> "Interior". It is false
        ' only when paint is "Interior" and the lock color is one of those three values. Paint
        ' "Exterior" passes whatever the lock color. Paint "Interior" with "Euro Black Ext Black
        ' Int" skips rule 89267.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) <> "Black Ext Black Int" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) <> "Euro Black Ext Black Int" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) <> "Contemporary Black Ext Black Int" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "Interior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) <> "Interior" Then        'Set paint color (Exterior and Interior Different)
            ' This runs after the 72405 block, so when both fire, this return is what the
            ' remaining blocks and the caller see.
            rc = GetWindowPartInstructionValue_Case267_R89267(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Interior: Set Part Color
        oRule.SetMainProperties(88539, 0, 0, 0, 0, 0)
        ' With the same precedence this is two alternatives: series 19, or series 24, each needing
        ' a "Clear Anodized" base color, paint "No" and mortise handle painting "Yes". Any other
        ' series ID fails both branches. Series 24 with those three answers fires; the same
        ' answers on series 20 do not.
        If winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Part, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "No" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
           winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Part, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "No" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" Then        'Set paint color (Exterior and Interior Same)
            rc = GetWindowPartInstructionValue_Case267_R88539(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Interior: Set Part Color
        oRule.SetMainProperties(88540, 0, 0, 0, 0, 0)
        ' Same shape as the 88539 test, but for "Slate (A33)". A base color cannot equal both
        ' strings, so at most one of the last two blocks fires. Whichever fires overrides what the
        ' earlier blocks left in rc.
        If winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Part, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "No" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
           winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Part, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Window, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Part, "Color / Finish", "Paint")) = "No" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" Then        'Set paint color (Exterior and Interior Same)
            rc = GetWindowPartInstructionValue_Case267_R88540(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' This is the return of the last block that fired, or the incoming rc when none did.
        Return rc

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get the calculated value of a particular Part Rule
    ''' </summary>
    ''' <param name="AssemblyID">ProductConstructionID of Assembly containing the specified Part</param>
    ''' <param name="PartID">ProductTypeComponentID of specified Part</param>
    ''' <param name="InstructionID">ProductTypeParameterID of specified Instruction</param>
    ''' -----------------------------------------------------------------------------

    Private Function GetWindowPartInstructionValue_Case267_R72411(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Exterior: Set Part Color
        oRule.SetMainProperties(82358, 0, 0, 0, 0, 0)
        ' This is reached from the top-level sequence only when paint is "Yes (Exterior and
        ' Interior Same)". It splits lock colors into two exact-match lists: ten values lead to
        ' rule 82358 and six to rule 82359. The lists share no value, so at most one branch runs.
        ' A lock color in neither list, such as "Black Ext Black Int", leaves rc as it came in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Color Match" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "White ext White Int" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse _
                    CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Cream Ext Cream Int" OrElse _
                        CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" OrElse _
                            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" OrElse _
                                CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior" OrElse _
                                    CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior" OrElse _
                                        CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Custom" Then        'Set paint color to match exterior window color (link variables need to be used in order to sync Qty, Matl and Finish)
            ' The return replaces rc. The second block below can run only when this one did not,
            ' so this value reaches the caller unchanged.
            rc = GetWindowPartInstructionValue_Case267_R82358(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Exterior: Set Part Color
        oRule.SetMainProperties(82359, 0, 0, 0, 0, 0)
        ' These six values all pair a black or brown exterior with a white interior. They lead to
        ' the 82359 chain, which builds an "EXT:No / INT:" value instead of the plain exterior
        ' color.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Black Ext White Int" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse _
                    CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse _
                        CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse _
                            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Window, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Part, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" Then        'Set paint color to match exterior window color (link variables need to be used in order to sync Qty, Matl and Finish)
            rc = GetWindowPartInstructionValue_Case267_R82359(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' This is the incoming rc, or the value from whichever lock-color branch matched.
        Return rc

    End Function

    ''' <summary>
    ''' This is the gate before the leaf that copies the exterior frame color straight into rc. Its
    ''' test is identical to the one in the 82359 gate; only the leaf it calls differs.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82358(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Exterior: Set Part Color
        oRule.SetMainProperties(82360, 0, 0, 0, 0, 0)
        ' The condition groups as: series 19 OrElse series 24 OrElse (One Point AndAlso handle
        ' "Yes") OrElse (Two Point AndAlso handle "Yes") OrElse (lock type is neither mortise
        ' value). It fails only outside series 19 and 24, when the lock type is a mortise type and
        ' the mortise handle answer is not "Yes". For example, series 20 with "Mortise Two Point"
        ' and handle "No" leaves rc untouched.
        If winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 24 OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
                        CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
                            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
                                CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso _
                                     CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) <> "Mortise One Point" Then        'Set paint color to match exterior window color (link variables need to be used in order to sync Qty, Matl and Finish)
            ' When the gate fails, nothing is assigned and the incoming rc passes through.
            rc = GetWindowPartInstructionValue_Case267_R82360(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' This leaf ignores the incoming rc and sets the result to the current assembly's exterior
    ''' frame color instruction value.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82360(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        ' The condition is the literal True, so the body always runs.
        If (True) Then
            'Exterior Color
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            ' The incoming rc is discarded here, so the result is exactly what the lookup
            ' returned, including an empty string.
            rc = sTemp

            ' The history entry is recorded under rule 72410 with action INSERTED, because the
            ' value starts fresh. It logs the function name and both lookup arguments, so the log
            ' shows where the value came from.
            Me.AddHistoryLogEntryVirtualFunctionRule(72410, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.INSERTED, BomHistoryTargets.RULEEVAL, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Frame Color"})

        End If
        ' This is always the looked-up exterior frame color.
        Return rc

    End Function

    ''' <summary>
    ''' This gate leads to the composite "EXT:No / INT:" leaf. Its test matches the 82358 gate case
    ''' for case.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82359(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Exterior: Set Part Color
        oRule.SetMainProperties(82363, 0, 0, 0, 0, 0)
        ' The grouping is the same as in the 82358 gate, so this fails only outside series 19 and
        ' 24, for a mortise lock type whose handle-painting answer is not "Yes". Series 19 always
        ' passes, whatever the lock answers.
        If winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 24 OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
                        CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
                            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Window, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Part, "Color / Finish", "Paint Mortise Handle")) = "Yes" OrElse _
                                CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso _
                                     CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Part, "Hardware", "Lock Type")) <> "Mortise One Point" Then        'Set paint color to match exterior window color (link variables need to be used in order to sync Qty, Matl and Finish)
            ' The leaf's return replaces rc. It discards the incoming value rather than appending
            ' to it.
            rc = GetWindowPartInstructionValue_Case267_R82363(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' This leaf builds the result in three pieces: a fixed exterior part, a fixed separator and
    ''' the exterior frame color. If the lookup returns "Bronze", rc ends up as "EXT:No /
    ''' INT:Bronze". If it returns an empty string, rc ends as "EXT:No / INT:".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82363(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        If (True) Then
            ' The first assignment overwrites whatever rc the caller passed in, so nothing from
            ' earlier rules survives this leaf.
            sTemp = "EXT:No"
            rc = sTemp
            ' This step is logged as INSERTED under rule 82362 because it starts the value. The
            ' later steps are logged as APPENDED, and each log call receives rc as it stands, so
            ' the entries show the string growing.
            Me.AddHistoryLogEntryStandardValueRule(82362, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.INSERTED, BomHistoryTargets.RULEEVAL, "EXT:No")

            ' The leading space in the separator is part of the output and keeps "No" and "/"
            ' apart.
            sTemp = " / INT:"
            ' The & operator appends to the string built so far; rc now reads "EXT:No / INT:".
            rc = rc & sTemp
            Me.AddHistoryLogEntryStandardValueRule(82361, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.APPENDED, BomHistoryTargets.RULEEVAL, " / INT:")


            'Exterior Color
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")

            ' VB's & treats Nothing as an empty string, so a lookup returning Nothing still leaves
            ' "EXT:No / INT:" rather than failing.
            rc = rc & sTemp

            ' The final step is logged under rule 82357 with the complete string and the lookup
            ' arguments, matching the lookup logged in the 82360 leaf.
            Me.AddHistoryLogEntryVirtualFunctionRule(82357, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.APPENDED, BomHistoryTargets.RULEEVAL, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Frame Color"})

        End If

        ' This is always the three-part composite, whatever rc held on entry.
        Return rc

    End Function

End Class
