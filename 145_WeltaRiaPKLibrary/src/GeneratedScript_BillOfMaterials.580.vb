' Builds the instruction value for window part 267 from the order's question answers. The entry
' function compares the lock color answer against four separate lists and passes rc to one rule
' function per list. The first list leads, through a lock type and mortise handle check, to the
' function that assembles the text. That builder starts from "EXT:", adds an exterior segment
' chosen by paint answer, series and aluminum base color, then " / INT:" and an interior segment.
' Each test first calls SetMainProperties on the shared oRule, and each value written is logged to
' history with its rule number and the string built so far.
Imports ZALDETIA.Services
Imports ZALDETIA.DataServices
Imports ZALDETIA.Contracts
Imports ZALDETIA.Data
Imports ZALDETIA.Primitives
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Part 255: Window Part Instruction Rule Lookups "

    '''<summary>BOM Rule script for "Window" Part Id#267 "Vinyl Lock 5520/5545 - 07"
    ''' Instruction Paths in Scope for Part:
    ''' WNP267/WNPIV267
    '''') Set Main Properties:
    '''  Str: 82349 -Choose True QV Str: 82354 -Choose False 'Level: 0</summary>
    ''' <remarks>Part Instruction Matching Path(s):
    ''' WNP267/WNPIV267</remarks>
    Private Function GetWindowPartInstructionValue_Case267_R72405(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Sets rule 82349 on oRule before the lock color test, so the CSRuleVariableValue calls
        ' below, which all receive oRule, run while that rule number is set.
        oRule.SetMainProperties(82349, , , , , )
        ' First of four lock color groups, mostly white, cream and custom finishes. No answer
        ' string appears in more than one group, so for a single answer at most one of the four
        ' branches runs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "White ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Cream Ext Cream Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Custom" Then
            ' The sub-rule's result replaces rc. If none of the four groups matches, rc goes back
            ' to the caller exactly as it came in.
            rc = GetWindowPartInstructionValue_Case267_R82349(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        '''' Begin GetWindowPartInstructionValue_Case_R82354: Set Main Properties
        oRule.SetMainProperties(82354, , , , , )
        ' Second group: black or brown exterior with a white interior. The rule number is reset
        ' first, so this test is evaluated under 82354 and not under the 82349 set above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Black Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" Then
            ' Like the other group branches, this one only replaces rc with what the sub-rule
            ' returns.
            rc = GetWindowPartInstructionValue_Case267_R82354(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        '''' Begin GetWindowPartInstructionValue_Case_R89266: Set Main Properties
        oRule.SetMainProperties(89266, , , , , )
        ' Third group: black on both sides, including the Euro and Contemporary forms.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Black Ext Black Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Black Ext Black Int" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Black Ext Black Int" Then
            ' Reached only for the black/black answers listed just above.
            rc = GetWindowPartInstructionValue_Case267_R89266(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        '''' Begin GetWindowPartInstructionValue_Case_R82348: Set Main Properties
        oRule.SetMainProperties(82348, , , , , )
        ' Fourth group: metal and plated finishes. The strings are compared exactly as spelled
        ' here, so the answer text must match them character for character.
        If CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brass" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brushed Chrome" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Brass PVD Finish" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Oil Rubbed Bronze" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Satin Nickel" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brass Plated" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Brushed Chrome" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Euro Satin Nickle" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV47_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Contemporary Satin Nickle" Then
            ' Last group; the branches never chain, and each passes the original rc to its
            ' sub-rule.
            rc = GetWindowPartInstructionValue_Case267_R82348(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Holds either the one matching sub-rule's result or the untouched input.
        Return rc
    End Function

    '''<summary>BOM Rule script for "Window" Part Id#267 "Vinyl Lock 5520/5545 - 07"
    ''' Instruction Paths in Scope for Part:
    ''' WNP267/WNPIV267
    '''') Set Main Properties:
    '''  Str: 82355 -Add 'Level: 0</summary>
    ''' <remarks>Part Instruction Matching Path(s):
    ''' WNP267/WNPIV267</remarks>
    Private Function GetWindowPartInstructionValue_Case267_R82349(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Sets rule 82355 so the lock type and handle lookups below are evaluated under it.
        oRule.SetMainProperties(82355, , , , , )
        ' True for series 19 or 24 regardless of hardware. Otherwise true when the lock is not
        ' mortise one point or two point, or when it is one of those and the mortise handle is
        ' painted ("Yes"). It fails only for another series with a mortise lock and an unpainted
        ' handle, for example series 5 with "Mortise One Point" and handle "No"; rc then returns
        ' unchanged.
        If winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 24 OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV48_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Mortise One Point" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) = "Yes") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV48_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Mortise Two Point" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) = "Yes") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV48_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV48_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) <> "Mortise One Point") Then
            ' The builder ignores the incoming rc and starts a new string.
            rc = GetWindowPartInstructionValue_Case267_R82355(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Either the built "EXT:... / INT:..." text or the input rc when the condition above
        ' failed.
        Return rc
    End Function

    '''<summary>BOM Rule script for "Window" Part Id#267 "Vinyl Lock 5520/5545 - 07"
    ''' Instruction Paths in Scope for Part:
    ''' WNP267/WNPIV267
    '''') Add History Log Entry.
    '''    Str: 72407 -Add
    '''') Set Main Properties:
    '''   Calculate Quantity, using value from 1%
    ''' Choose "EXT:" using:
    '''  Value: 72403</summary>
    ''' <remarks>Part Instruction Matching Path(s):
    ''' WNP267/WNPIV267</remarks>
    Private Function GetWindowPartInstructionValue_Case267_R82355(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Work buffer for each fragment. Every block below appends newStr to rc and then logs it.
        Dim newStr As String = String.Empty
        ' Unconditional block: rc is reset here, so whatever value the caller passed in is
        ' discarded.
        If True Then
            ' Prefix for the exterior segment, which the following rules append to.
            newStr = "EXT:"
            ' Assignment, not append; this is the one place rc is replaced outright.
            rc = newStr
            ' Logged as SetValue, unlike every later entry, which uses AppendValue, because this
            ' step replaces the value. No SetMainProperties call precedes it, so oRule still holds
            ' 82355.
            AddHistoryLogEntryStandardValueRule(72407, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "EXT:")
        End If
        ' Part 267 is passed from this point on, so each later rule number is set together with
        ' the part id.
        oRule.SetMainProperties(72403, , , , 267, )
        ' Exterior color is appended for paint "Exterior" or for different exterior and interior
        ' colors. With paint "Interior" or any other answer nothing is appended here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ''' Begin GetOtherAssemblyInstructionValue(...)
            '''  Value: 72403
            newStr = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            ' Appends the exterior frame color read from the current assembly. For paint
            ' "Exterior" on series 24, rc becomes "EXT:" followed by that color.
            rc &= newStr
            ' Logged as a virtual function rule, so the entry records the lookup's source assembly
            ' and instruction name along with the combined rc.
            AddHistoryLogEntryVirtualFunctionRule(72403, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
            ''' End GetOtherAssemblyInstructionValue(...)
        End If
        '''' Begin GetWindowPartInstructionValue_Case_R82881: Set Main Properties
        oRule.SetMainProperties(82881, , , , 267, )
        ' Decides whether the exterior segment reads "No" when only the interior is painted. For
        ' series other than 19, paint "Interior" is enough. For series 19, the answer also depends
        ' on the aluminum base color. Any other color with interior paint gives "No". "Slate
        ' (A33)" or "Clear Anodized" gives "No" only when the mortise handle is not painted. Those
        ' two colors with a painted handle are handled by 84596 and 84597 below.
        If (winProps.iSeriesID <> 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior") OrElse _
            (winProps.iSeriesID = 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) <> "Slate (A33)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) <> "Clear Anodized" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior") OrElse _
            (winProps.iSeriesID = 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) <> "Yes") OrElse _
            (winProps.iSeriesID = 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) <> "Yes") Then
            ' For series 24 with paint "Interior", rc is now "EXT:No".
            newStr = "No"
            ' Appended, so the "EXT:" prefix set above is kept.
            rc &= newStr
            ' The logged rc already includes "No", so the history entry shows the full text built
            ' so far.
            AddHistoryLogEntryStandardValueRule(82881, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "No")
        End If
        ' Rule 84596 is set whether or not the test below passes.
        oRule.SetMainProperties(84596, , , , 267, )
        ' Series 19, clear anodized exterior, interior paint and painted handle. Because the base
        ' color is a single answer, this and the slate test below cannot both pass, so at most one
        ' code suffix is added. Example: rc becomes "EXT:S-14P".
        If (winProps.iSeriesID = 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) = "Yes") Then
            ' Fixed code for the clear anodized case.
            newStr = "S-14P"
            ' Appended after "EXT:", because 82881 excluded this combination and added nothing.
            rc &= newStr
            ' Records the code under rule 84596.
            AddHistoryLogEntryStandardValueRule(84596, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "S-14P")
        End If
        ' Counterpart of 84596 for the slate base color.
        oRule.SetMainProperties(84597, , , , 267, )
        ' Same conditions as 84596 except the base color is "Slate (A33)".
        If (winProps.iSeriesID = 19 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Question, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, , "Color / Finish", "Paint Mortise Handle")) = "Yes") Then
            ' Fixed code for the slate case.
            newStr = "A-33P"
            ' Example: series 19, slate, paint "Interior", handle "Yes" gives "EXT:A-33P".
            rc &= newStr
            ' Records the code under rule 84597.
            AddHistoryLogEntryStandardValueRule(84597, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "A-33P")
        End If

        ' Unconditional, so the separator appears even when neither side added anything. For
        ' example, paint answered with something outside the tested values yields "EXT: / INT:".
        If True Then
            ' Separator between the exterior and interior segments. Every later append belongs to
            ' the interior side.
            newStr = " / INT:"
            ' Placed after all exterior rules, so exterior fragments always come before this
            ' separator.
            rc &= newStr
            ' No SetMainProperties call precedes this, so oRule still holds 84597 while 72408 is
            ' logged.
            AddHistoryLogEntryStandardValueRule(72408, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, " / INT:")
        End If
        ' Starts the interior segment rules.
        oRule.SetMainProperties(72406, , , , 267, )
        ' Mirrors the exterior test: interior color is appended for paint "Interior" or for
        ' different exterior and interior colors.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ''' Begin GetOtherAssemblyInstructionValue(...)
            '''  Value: 72406
            newStr = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            ' Example: paint "Yes (Exterior and Interior Different)" yields "EXT:" + exterior
            ' color + " / INT:" + interior color.
            rc &= newStr
            ' Logs the interior frame color lookup with the full string built so far.
            AddHistoryLogEntryVirtualFunctionRule(72406, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")
            ''' End GetOtherAssemblyInstructionValue(...)
        End If
        '''' Begin GetWindowPartInstructionValue_Case_R82882: Set Main Properties
        '''' Choose "No"
        oRule.SetMainProperties(82882, , , , 267, )
        ' Only an exterior-only paint job marks the interior as "No". There is no series or base
        ' color variation here, unlike the exterior side.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" Then
            ' Interior counterpart of the "No" appended by 82881.
            newStr = "No"
            ' Example: series 24, paint "Exterior" gives "EXT:" + exterior color + " / INT:No".
            rc &= newStr
            ' Final history entry; its rc equals the value this function returns.
            AddHistoryLogEntryStandardValueRule(82882, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "No")
        End If

        ' Returned to GetWindowPartInstructionValue_Case267_R82349, which passes it back unchanged
        ' to the entry function.
        Return rc
    End Function

#End Region

End Class
