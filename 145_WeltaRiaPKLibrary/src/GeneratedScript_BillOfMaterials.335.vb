' Builds one bill-of-materials instruction string for window case 829 by passing the running
' string rc through a chain of private functions, each of which appends fixed codes, lookup-table
' results or a custom function result and returns the extended string. Every append is followed by
' a history log entry that records the rule number and rc as it stands after the append. Before
' most rule conditions or lookups, SetMainProperties loads that rule's number into the shared
' oRule, so each nested call leaves oRule holding its own rule and the caller must set it again.
' Branches are chosen by winProps.iSeriesID, AssemblyID and the answers stored on winProps. The
' order of appends fixes where each segment sits in the final code.
Imports System.Windows.Forms
Imports ZALDETIA.SalesAutomation.PricingLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the main code in this order: base color, then exterior color for series 19 or 24,
    ''' then garden door model, "PA", then F or M, then glass type for double glazing or "T" for
    ''' triple, then the grill code. For example, with series 19, double glazing and a true
    ''' AcI821Cfx condition, rc receives color, exterior color, garden, "PA", "F", glass type and
    ''' grill in that order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R69160(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        Dim sAttributeValue As String = ""
        oRule.SetMainProperties(69159, 0, 829, 0, 0, 0)
        ' This rule has no condition, so the base color lookup always runs.
        If (True) Then
            oRule.SetLookupProperties(405, 488, "Smart Code ODY-REN-BV 05 Color")
            sAttributeValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_BaseColorAnswer", RuleVariableTypes.AttributeValue, winProps.QV14_BaseColor_BaseColorAnswer, RuleSections.Attribute, "Base Color", "Base Color"))
            ' The table id "488" matches the table passed to SetLookupProperties just above, and
            ' the selected base color answer is the key.
            lookupString = DataAccess.LookupAttribute(sAttributeValue, String.Empty, String.Empty, "488")
            ' Each lookup result is concatenated straight onto rc with no separator, so each
            ' segment's length fixes where the next one starts.
            rc += lookupString
            AddHistoryLogEntryLookupTableRule(69159, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "Smart Code ODY-REN-BV 05 Color")
        End If
        ' Only series 19 and 24 insert the exterior color segment, and it falls between the base
        ' color and garden segments.
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            rc = GetWindowInstructionValue_Case829_R72352(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' This reset is needed because the nested call for series 19 or 24 leaves oRule set to
        ' rule 72353.
        oRule.SetMainProperties(69161, 0, 829, 0, 0, 0)
        If (True) Then
            oRule.SetLookupProperties(406, 489, "Smart Code ODY-REN-BV 06 Garden")
            sAttributeValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.AttributeValue, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Attribute, "Garden", "Door Model"))
            ' Table 489 is keyed by the Garden door model answer and follows the same pattern as
            ' table 488 above.
            lookupString = DataAccess.LookupAttribute(sAttributeValue, String.Empty, String.Empty, "489")
            rc += lookupString
            AddHistoryLogEntryLookupTableRule(69161, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "Smart Code ODY-REN-BV 06 Garden")
            ' The fixed "PA" is logged under rule 69145 even though oRule still holds 69161 from
            ' the garden lookup.
            lookupString = "PA"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(69145, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "PA")
        End If
        ' The custom condition is worked out lazily: it is evaluated at most once per winProps,
        ' and clearing CFNotSet caches the result for later checks.
        If (winProps.CFNotSet_AcI821Cfx) Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        ' A true condition adds "F" to the code.
        If (winProps.CF_AcI821Cfx = True) Then
            lookupString = "F"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(69146, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "F")
        End If
        ' The flag was cleared above, so this guard does not call CustomCondition again, and both
        ' tests read the same cached value.
        If (winProps.CFNotSet_AcI821Cfx) Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        ' A false condition adds "M" instead. Because both tests read the same cached flag, the
        ' code gets F or M, not both.
        If (winProps.CF_AcI821Cfx = False) Then
            lookupString = "M"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(69147, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "M")
        End If
        oRule.SetMainProperties(70235, 0, 829, 0, 0, 0)
        ' The glazing answer must exactly match "Double - Sealed Unit" for the glass type lookup
        ' in table 492 to run. Any other answer skips the lookup.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.AttributeValue, winProps.QV11_Glass_GlazingMethodAnswer, RuleSections.Screen, "Glass", "Glazing Method")) = "Double - Sealed Unit") Then
            oRule.SetLookupProperties(409, 492, "Smart Code ODY-REN-BV 09 Glass Type")
            sAttributeValue = CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlassTypeAnswer", RuleVariableTypes.AttributeValue, winProps.QV15_Glass_GlassTypeAnswer, RuleSections.Attribute, "Glass", "Glass Type"))
            lookupString = DataAccess.LookupAttribute(sAttributeValue, String.Empty, String.Empty, "492")
            rc += lookupString
            AddHistoryLogEntryLookupTableRule(70235, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "Smart Code ODY-REN-BV 09 Glass Type")
        End If
        oRule.SetMainProperties(72355, 0, 829, 0, 0, 0)
        ' Triple glazing adds the fixed "T" in the glass position instead of a looked-up type. A
        ' glazing method that is neither double nor triple adds nothing here.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlazingMethodAnswer", RuleVariableTypes.AttributeValue, winProps.QV11_Glass_GlazingMethodAnswer, RuleSections.Screen, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
            lookupString = "T"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72355, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "T")
        End If
        If (True) Then
            ' Whatever GenerateSliderGrillSmartCode returns is appended as is, and it forms the
            ' last segment of this code.
            lookupString = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            rc += lookupString
            AddHistoryLogEntryCustomFunctionRule(70236, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "GenerateSliderGrillSmartCode")
        End If
        ' Returns rc through the function name. The caller must use this return value, because
        ' String is immutable and the ByVal parameter rc is only a local copy.
        GetWindowInstructionValue_Case829_R69160 = rc
    End Function

    ''' <summary>
    ''' Appends the exterior aluminum base color, looked up in table 506. It is reached from R69160
    ''' only for series 19 or 24, and it leaves oRule set to rule 72353.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72352(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        Dim sAttributeValue As String = ""
        oRule.SetMainProperties(72353, 0, 829, 0, 0, 0)
        If (True) Then
            oRule.SetLookupProperties(417, 506, "Smart Code BVP 06 Exterior Color")
            sAttributeValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AttributeValue, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Attribute, "Base Color", "Exterior Aluminum Base Color"))
            lookupString = DataAccess.LookupAttribute(sAttributeValue, String.Empty, String.Empty, "506")
            rc += lookupString
            AddHistoryLogEntryLookupTableRule(72353, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "Smart Code BVP 06 Exterior Color")
        End If
        GetWindowInstructionValue_Case829_R72352 = rc
    End Function

    ''' <summary>
    ''' Always appends "FX" and logs it under rule 72504. It does not touch oRule, so whatever rule
    ''' the caller last set stays in place.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72505(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        If (True) Then
            lookupString = "FX"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72504, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "FX")
        End If
        GetWindowInstructionValue_Case829_R72505 = rc
    End Function

    ''' <summary>
    ''' Chooses the handing segment by series. Series 1 and 18 take their handing from the screen
    ''' answers in R72292. Every other series takes it from the operating panel answer in R72290.
    ''' The two conditions are exact opposites, so exactly one branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72275(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
            rc = GetWindowInstructionValue_Case829_R72292(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If Not (winProps.iSeriesID = 18) AndAlso Not (winProps.iSeriesID = 1) Then
            rc = GetWindowInstructionValue_Case829_R72290(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        GetWindowInstructionValue_Case829_R72275 = rc
    End Function

    ''' <summary>
    ''' For series 1 or 18, first adds a handing prefix from the assembly: "L/" for assemblies 130
    ''' and 169, "R/" for 131 and 170, and no prefix for any other assembly. It then adds a handing
    ''' letter from the screen answers. For example, assembly 131 with screen side "Right" and a
    ''' screen option other than "None" gives "R/R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72292(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        If (AssemblyID = 130) OrElse (AssemblyID = 169) Then
            lookupString = "L/"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(75950, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "L/")
        End If
        If (AssemblyID = 131) OrElse (AssemblyID = 170) Then
            lookupString = "R/"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(75951, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "R/")
        End If
        oRule.SetMainProperties(72291, 0, 829, 0, 0, 0)
        ' Choosing no screen at all produces "L" through the second test, whatever the screen side
        ' answer is.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_ScreenSideAnswer", RuleVariableTypes.AttributeValue, winProps.QV17_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Screen_ScreenOptionAnswer", RuleVariableTypes.AttributeValue, winProps.QV18_Screen_ScreenOptionAnswer, RuleSections.Screen, "Screen", "Screen Option")) = "None") Then
            lookupString = "L"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72291, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "L")
        End If
        oRule.SetMainProperties(72293, 0, 829, 0, 0, 0)
        ' This test runs on its own, separate from the "L" rule above, and appends "R" whenever
        ' the screen side answer is "Right".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_ScreenSideAnswer", RuleVariableTypes.AttributeValue, winProps.QV17_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right") Then
            lookupString = "R"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72293, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "R")
        End If
        GetWindowInstructionValue_Case829_R72292 = rc
    End Function

    ''' <summary>
    ''' For series other than 1 and 18, reads the operating panel answer. An exact "Left…" match
    ''' adds "L", an exact "Right…" match adds "R", and any other answer, such as the 3LITE or
    ''' center-panel values, adds nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72290(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        oRule.SetMainProperties(70937, 0, 829, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
            lookupString = "L"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(70937, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "L")
        End If
        oRule.SetMainProperties(72279, 0, 829, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then
            lookupString = "R"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72279, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "R")
        End If
        GetWindowInstructionValue_Case829_R72290 = rc
    End Function

    ''' <summary>
    ''' Handles multi-panel layouts. Answers for 3LITE panels or for left and right operating panels
    ''' go to R72285, center-panel answers go to R72287, and some assembly and side pairs then get
    ''' "-FX".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72276(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        ' The grouping rules 72285 and 72287 are set with 0 in the third argument, while the
        ' value-setting rules in this code pass 829.
        oRule.SetMainProperties(72285, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") Then
            rc = GetWindowInstructionValue_Case829_R72285(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(72287, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            rc = GetWindowInstructionValue_Case829_R72287(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(72280, 0, 829, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this condition reads as four assembly and answer
        ' pairs. Assemblies 131 and 170 match with the Left 3LITE answer, and 130 and 169 match
        ' with the Right 3LITE answer. For example, assembly 131 with Left 3LITE in series 1 gives
        ' "R/" and "R" from R72285 and then "-FX", so rc ends with "R/R-FX".
        If (AssemblyID = 131) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 170) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 130) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then
            lookupString = "-FX"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72280, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "-FX")
        End If
        GetWindowInstructionValue_Case829_R72276 = rc
    End Function

    ''' <summary>
    ''' Adds the panel letter for 3LITE and left-and-right layouts. Series 1 first gets a slash
    ''' prefix from R75959. Assemblies 132 and 171 then get "C", assemblies 130 and 169 get "L", and
    ''' assemblies 131 and 170 get "R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72285(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        ' Both operands test the same value, so only series 1 reaches the prefix function.
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 1) Then
            rc = GetWindowInstructionValue_Case829_R75959(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(70939, 0, 829, 0, 0, 0)
        ' The "C" test rules out the center-panel answers. When this function is reached from
        ' R72276, the answer is already a 3LITE or left-and-right value, so for assemblies 132 and
        ' 171 the test passes.
        If (AssemblyID = 132) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") OrElse (AssemblyID = 171) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.AttributeValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Screen, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") Then
            lookupString = "C"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(70939, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "C")
        End If
        ' The assembly sets 130/169, 131/170 and 132/171 do not overlap, so each assembly adds at
        ' most one of the letters C, L and R.
        If (AssemblyID = 130) OrElse (AssemblyID = 169) Then
            lookupString = "L"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72283, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "L")
        End If
        If (AssemblyID = 131) OrElse (AssemblyID = 170) Then
            lookupString = "R"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(72284, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "R")
        End If
        GetWindowInstructionValue_Case829_R72285 = rc
    End Function

    ''' <summary>
    ''' Adds "R/" for assemblies 131 and 170 or "L/" for 130 and 169. It tests R before L, but the
    ''' sets do not overlap, so at most one prefix is added, and any other assembly adds none.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R75959(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim lookupString As String = String.Empty
        If (AssemblyID = 131) OrElse (AssemblyID = 170) Then
            lookupString = "R/"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(75960, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "R/")
        End If
        If (AssemblyID = 130) OrElse (AssemblyID = 169) Then
            lookupString = "L/"
            rc += lookupString
            AddHistoryLogEntryStandardValueRule(75958, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.Instruction, "L/")
        End If
        GetWindowInstructionValue_Case829_R75959 = rc
    End Function

End Class
