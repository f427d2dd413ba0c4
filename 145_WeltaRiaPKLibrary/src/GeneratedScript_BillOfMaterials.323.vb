' Computes bill-of-materials instruction values for window instructions 855, 852 and 912. It does
' this by testing a fixed sequence of rule conditions against a window's configuration answers,
' series ID and product type. Each rule first stamps its identifiers onto the shared BOMRule
' through SetMainProperties, then reads answers through CSRuleVariableValue, and on a match writes
' the result and logs a history entry under the same rule number. Rules run in source order and a
' later match overwrites an earlier one, so the last matching rule decides the returned value.
' Instruction 855 hands a final override to a second function keyed on the exterior aluminum base
' color, while 852 and 912 build their own BOMRule from the source window.
Imports WeltaRia
Imports WeltaRia.AParadigmObject

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Resolves instruction 855 from the lock color and lock type answers. The incoming rc is the
    ''' fallback value. It is a ByVal copy, so the caller's variable is untouched, and it comes back
    ''' unchanged when no rule matches. The caller supplies oRule and winProps, and every rule below
    ''' reuses them.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case855_R70981(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV855, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' rv is scratch for each rule's candidate value; rc is the running result that is
        ' returned.
        Dim rv As String = String.Empty

        ' Rule 70976 fires for any series other than 19 and 24 in two cases: when the lock color
        ' is Color Match, or when the lock type is neither mortise variant. Either case copies the
        ' Unit assembly's Interior Frame Color instruction.
        oRule.SetMainProperties(70976, 0, 855, 0, 0, 0)
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") _
            OrElse (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise Two Point" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise One Point") Then
            'Use the Interior Frame Color product instruction from the Unit Assembly
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Interior Frame Color")
            ' Copying into rc is what makes the match count, since only rc is returned or passed
            ' on.
            rc = rv
            ' Logged as a virtual-function rule with the looked-up assembly and instruction names
            ' as arguments, unlike the fixed-value rules below.
            AddHistoryLogEntryVirtualFunctionRule(70976, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Unit", "Interior Frame Color"})
        End If
        ' Rule 88107 covers exactly the series that 70976 excludes: series 19 or 24 with the Level
        ' 40 handle and Color Match gives W141. The doubled quotes are VB escapes, so the compared
        ' text holds literal quote marks around D.
        oRule.SetMainProperties(88107, 0, 855, 0, 0, 0)
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") _
            OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") Then
            rv = "W141"
            rc = rv
            ' The fixed code is passed both as the result and as the logged value, so changing one
            ' code means changing both literals.
            AddHistoryLogEntryStandardValueRule(88107, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "W141")
        End If
        ' The color rules 70977 through 83491 each map a group of lock color answers to a fixed
        ' code. Their groups do not overlap each other, but several overlap answers also handled
        ' by 70976 before and by 82381 after, and whichever runs later wins.
        oRule.SetMainProperties(70977, 0, 855, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color"))) = "Brass" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brass Plated" Then
            rv = "LAITON"
            rc = rv
            AddHistoryLogEntryStandardValueRule(70977, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "LAITON")
        End If
        oRule.SetMainProperties(70978, 0, 855, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color"))) = "Brushed Chrome" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brushed Chrome" Then
            rv = "CHROME"
            rc = rv
            AddHistoryLogEntryStandardValueRule(70978, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "CHROME")
        End If
        oRule.SetMainProperties(70979, 0, 855, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color"))) = "Oil Rubbed Bronze" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze" Then
            rv = "BRONZE"
            rc = rv
            AddHistoryLogEntryStandardValueRule(70979, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "BRONZE")
        End If
        oRule.SetMainProperties(70980, 0, 855, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color"))) = "Satin Nickel" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Satin Nickle" Then
            rv = "NICKEL"
            rc = rv
            AddHistoryLogEntryStandardValueRule(70980, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "NICKEL")
        End If
        ' Only this one Euro black answer maps to NOIR; black-exterior answers with white
        ' interiors fall under 87365 instead.
        oRule.SetMainProperties(86354, 0, 855, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext Black Int" Then
            rv = "NOIR"
            rc = rv
            AddHistoryLogEntryStandardValueRule(86354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "NOIR")
        End If
        oRule.SetMainProperties(87365, 0, 855, 0, 0, 0)
        ' Nine white-interior answers map to BLANC regardless of exterior color. Example: on
        ' series 5 with a non-mortise lock, White ext White Int first takes the Interior Frame
        ' Color from 70976, then is overwritten here with BLANC.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color"))) = "White ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Black Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brown Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro White Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" Then
            rv = "BLANC"
            rc = rv
            AddHistoryLogEntryStandardValueRule(87365, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "BLANC")
        End If
        ' Three cream answers, plain, Contemporary and Euro, map to CREME.
        oRule.SetMainProperties(83491, 0, 855, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Cream Ext Cream Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" Then
            rv = "CREME"
            rc = rv
            AddHistoryLogEntryStandardValueRule(83491, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "CREME")
        End If
        ' Rule 82381 is stamped with 0 instead of 855 as its third property. For Color Match, the
        ' white answers listed, either Door Exterior Color answer, or Custom, the current rc goes
        ' to the override function, whose result becomes the return value.
        oRule.SetMainProperties(82381, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "White ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro White Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Custom" Then
            ' Passing rc in lets the helper return it unchanged when its own rules fail. Example:
            ' series 19 with the Level 40 handle, Color Match and base color Slate (A33) sets W141
            ' at 88107, then the helper replaces it with A33.
            rc = GetWindowInstructionValue_Case855_R82381(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns the last matching rule's value, or the caller's rc if nothing matched.
        Return rc
    End Function
    ''' <summary>
    ''' Applies the exterior aluminum base color override for instruction 855 on series 19 and 24
    ''' only. For every other series both rules fail and the incoming rc is returned as is. It
    ''' shares the caller's oRule, so the properties set here replace those set for rule 82381.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case855_R82381(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV855, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty

        oRule.SetMainProperties(82378, 0, 855, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so the unparenthesised second half still reads as
        ' series 24 and Slate (A33). The whole test is series 19 or 24 with that color.
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV13_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)") _
                OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV13_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
            rv = "A33"
            rc = rv
            AddHistoryLogEntryStandardValueRule(82378, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "A33")
        End If
        oRule.SetMainProperties(82379, 0, 855, 0, 0, 0)
        ' Same shape for Clear Anodized, giving S14. The two colors are distinct answers, so at
        ' most one of these two rules fires.
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV13_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized") _
            OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV13_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            rv = "S14"
            rc = rv
            AddHistoryLogEntryStandardValueRule(82379, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "S14")
        End If
        ' Either A33, S14, or the rc handed in by the caller.
        Return rc
    End Function
    ''' <summary>
    ''' Produces instruction 852. The condition below is the constant True, so every call returns
    ''' Barrure au Seuil and logs it under rule 70018, whatever the window's answers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case852(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rcVal As String, oRule As BOMRule, window As WeltaRia.AWindow, wrapping As WeltaRia.MIREVELWrapping, gridLine As WeltaRia.AGrilleApp

        rcVal = String.Empty
        window = SourceWindow : wrapping = Nothing : gridLine = Nothing
        ' SourceWindow is dereferenced here without a check, so passing Nothing raises a
        ' NullReferenceException.
        wrapping = window.ParentWrapping : gridLine = window.Grilleapp
        ' The rule is tied to the window, its parent wrapping and its grille application before
        ' any value is produced.
        oRule = New BOMRule : oRule.Window = window : oRule.Wrapping = wrapping : oRule.GrilleApp = gridLine
        Dim ipbar As String = String.Empty

        If True Then
            ipbar = "Barrure au Seuil"
            rcVal = ipbar
            AddHistoryLogEntryStandardValueRule(70018, rcVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Barrure au Seuil")
        End If
        Return rcVal
    End Function
    ''' <summary>
    ''' Produces the quantity for instruction 912 as a string, from the operating panel answer, the
    ''' series ID and the base product type. Returns an empty string when neither rule matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case912(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rcVal As String, oRule As BOMRule, window As WeltaRia.AWindow, wrapping As WeltaRia.MIREVELWrapping, gridLine As WeltaRia.AGrilleApp

        rcVal = String.Empty
        window = SourceWindow : wrapping = Nothing : gridLine = Nothing
        wrapping = window.ParentWrapping : gridLine = window.Grilleapp
        ' The rule carries the window, wrapping and grille app, and here it is also the rule
        ' against which the answers below are evaluated.
        oRule = New BOMRule : oRule.Window = window : oRule.Wrapping = wrapping : oRule.GrilleApp = gridLine

        Dim qnty As String = String.Empty

        ' The wrapper is built from the window and supplies the answer, series ID and base product
        ' type read by both rules.
        Dim winProps As New WindowInfo_WNAIV912(window)
        ' Rule 71683 gives 1 for any single operating panel answer: left, right, their 3LITE
        ' forms, or either center panel.
        oRule.SetMainProperties(71683, 0, 912, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            qnty = "1"
            rcVal = qnty
            AddHistoryLogEntryStandardValueRule(71683, rcVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "1")
        End If
        ' Rule 71684 gives 2 for series 1 or 18, for either two-panel answer, or for any patio
        ' door product. It runs after 71683 and overrides it: series 1 with Left Operating Panel
        ' (Exterior View) first gets 1, then 2, and returns 2.
        oRule.SetMainProperties(71684, 0, 912, 0, 0, 0)
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse winProps.iBasePType = WeltaRia.ProductTypes.PatioDoor Then
            qnty = "2"
            rcVal = qnty
            AddHistoryLogEntryStandardValueRule(71684, rcVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "2")
        End If

        ' Holds the last matching rule's quantity, or the empty string if neither fired.
        Return rcVal
    End Function

End Class
