' Builds one window code string by appending segments to rc, one rule at a time, and returns it.
' Each rule block sets the shared oRule's main properties to that rule's ID and then tests a
' condition. If the condition holds, the block appends a segment: a table lookup through
' DataAccess.LookupAttribute, a fixed literal, or the output of CustomBOMValue. It then logs a
' history entry with the rule ID and the code built so far. Grille and sliding-door branches are
' split into helper methods that take rc and return it extended, so the order of the blocks and
' calls is the order of the segments in the code.
Imports System.Data.OleDb
Imports WeltaRia

' ReSharper disable CheckNamespace
' ReSharper restore CheckNamespace
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends the case 752 segments to the incoming rc and returns the result. rc is passed ByVal,
    ''' so the caller's string changes only if it stores the return value. Every block tests values
    ''' from winProps or gaProps through CSRuleVariableValue. Because of this, the same answer can
    ''' be read several times in one block.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67048(AssemblyID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV752, winProps As WindowInfo_WNAIV752, oAttributes As BOMLookupRoutineAttributes) As String
        ' rvTable is used only by the capping lookup, which takes two inputs. The other lookups
        ' pass String.Empty in its position.
        Dim rvValue As String, rvTable As String
        Dim strTempValue As String = String.Empty
        rvValue = ""
        rvTable = ""

        ' Rule 67047 has an always-true condition, so the base color lookup segment is appended
        ' for every window.
        oRule.SetMainProperties(67047, 0, 752, 0, 0, 0)
        If (True) Then

            ' The second lookup-property number, 488, is the same table ID passed as text to
            ' LookupAttribute below. The two values must be changed together.
            oRule.SetLookupProperties(405, 488, "Smart Code ODY-REN-BV 05 Color")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_BaseColorAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV7_BaseColor_BaseColorAnswer, RuleSections.Result, "Base Color", "Base Color"))
            ' The lookup result is appended as returned. Nothing is checked first, so an empty
            ' result adds no characters but is still logged.
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "488")
            rc &= strTempValue
            ' The history entry gets rc after the append, so each log line shows the cumulative
            ' code up to and including this rule.
            AddHistoryLogEntryLookupTableRule(67047, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 05 Color")
        End If

        oRule.SetMainProperties(67074, 0, 752, 0, 0, 0)
        ' This test and the one for rule 69779 are exact complements on iSeriesID. Series 19 and
        ' 24 get the exterior aluminum color lookup (table 506). Every other series gets the
        ' garden door-model lookup (table 489). Exactly one of these two segments is appended.
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24) Then

            oRule.SetLookupProperties(406, 489, "Smart Code ODY-REN-BV 06 Garden")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Result, "Garden", "Door Model"))
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "489")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(67074, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 06 Garden")
        End If

        oRule.SetMainProperties(69779, 0, 752, 0, 0, 0)
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then

            oRule.SetLookupProperties(417, 506, "Smart Code BVP 06 Exterior Color")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Result, "Base Color", "Exterior Aluminum Base Color"))
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "506")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(69779, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code BVP 06 Exterior Color")
        End If

        oRule.SetMainProperties(67075, 0, 752, 0, 0, 0)
        ' Rules 67075 and 67076 share this unconditional block. The assembly segment and the jamb
        ' depth segment are therefore always appended together, in that order.
        If (True) Then

            oRule.SetLookupProperties(407, 490, "Smart Code ODY-REN-BV 07 Assembly")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.Result, "Unit Type", "Assembly"))
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "490")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(67075, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 07 Assembly")

            ' The main properties are switched to 67076 before the second lookup, so that lookup
            ' and its history entry run under their own rule ID.
            oRule.SetMainProperties(67076, 0, 752, 0, 0, 0)
            oRule.SetLookupProperties(408, 491, "Smart Code ODY-REN-BV 08 Jamb Depth")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BaseJambDepthAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV11_Frame_BaseJambDepthAnswer, RuleSections.Result, "Frame", "Base Jamb Depth"))
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "491")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(67076, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 08 Jamb Depth")
        End If

        oRule.SetMainProperties(67077, 0, 752, 0, 0, 0)
        ' This test is the complement of rule 72047's test. A glazing method other than "Triple -
        ' Sealed Unit" gets the glass type lookup, and a triple sealed unit gets the literal "T"
        ' instead.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV13_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) <> "Triple - Sealed Unit") Then

            oRule.SetLookupProperties(409, 492, "Smart Code ODY-REN-BV 09 Glass Type")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Result, "Glass", "Glass Type"))
            strTempValue = DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "492")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(67077, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 09 Glass Type")

        End If

        oRule.SetMainProperties(72047, 0, 752, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV13_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then

            strTempValue = "T"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(72047, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "T")

        End If

        oRule.SetMainProperties(72263, 0, 752, 0, 0, 0)
        ' Rule 72263 is independent of the glazing tests above. A non-triple unit with glass type
        ' "V-Groove, Low-E/Argon" gets its glass type lookup result followed by "L". A triple unit
        ' with that glass type gets "T" then "L".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") Then

            strTempValue = "L"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(72263, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "L")

        End If

        oRule.SetMainProperties(67113, 0, 752, 0, 0, 0)
        ' AndAlso binds tighter than OrElse. The test is true unless Paint Grilles is "No" and
        ' iGAI is 1, 2, 3 or 4. For example, iGAI 2 with "Yes" runs the custom grille function.
        ' iGAI 2 with "No" skips it and falls through to rule 67115. When iGAI is outside 1 to 4,
        ' the first clause is true and the Paint Grilles reads are short-circuited. Together with
        ' the four rules below, exactly one grille branch runs.
        If (gaProps.iGAI <> 1 AndAlso gaProps.iGAI <> 2 AndAlso gaProps.iGAI <> 3 AndAlso gaProps.iGAI <> 4 OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) <> "No" AndAlso gaProps.iGAI = 1) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) <> "No" AndAlso gaProps.iGAI = 2) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) <> "No" AndAlso gaProps.iGAI = 3) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) <> "No" AndAlso gaProps.iGAI = 4)) Then

            strTempValue = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            rc &= strTempValue
            AddHistoryLogEntryCustomFunctionRule(67113, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "GenerateSliderGrillSmartCode")

        End If

        ' These branching rules pass 0 in the third position, where the value-producing rules pass
        ' 752.
        oRule.SetMainProperties(67097, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) = "No" AndAlso gaProps.iGAI = 1) Then

            ' The helper adds the grille segment chosen by iGPI. Its returned string replaces rc,
            ' so later segments follow it.
            rc = GetWindowInstructionValue_Case752_R67097(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(67115, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) = "No" AndAlso gaProps.iGAI = 2) Then

            rc = GetWindowInstructionValue_Case752_R67115(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(67130, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) = "No" AndAlso gaProps.iGAI = 3) Then

            rc = GetWindowInstructionValue_Case752_R67130(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(67145, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_ga_PaintGrillesAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV15_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) = "No" AndAlso gaProps.iGAI = 4) Then

            rc = GetWindowInstructionValue_Case752_R67145(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The capping lookup is keyed by two answers: interior frame material as the value, and
        ' brickmould or nail fin as the second argument, both into table 494.
        oRule.SetMainProperties(67079, 0, 752, 0, 0, 0)
        If (True) Then

            oRule.SetLookupProperties(411, 494, "Smart Code ODY-REN-BV 11 Capping")

            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV17_Frame_InteriorFrameMaterialAnswer, RuleSections.Result, "Frame", "Interior Frame Material"))
            ' This second answer is read only here. It fills the second argument of
            ' LookupAttribute.
            rvTable = CSRuleVariableValue(oRule, New RuleVariable("QV18_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV18_Frame_BrickmouldorNailFinAnswer, RuleSections.Result, "Frame", "Brickmould or Nail Fin"))
            strTempValue = DataAccess.LookupAttribute(rvValue, rvTable, String.Empty, "494")
            rc &= strTempValue
            AddHistoryLogEntryLookupTableRule(67079, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "Smart Code ODY-REN-BV 11 Capping")

        End If

        ' These dispatches test iBasePType and set no main properties first. oRule keeps whatever
        ' state the capping rule or the helpers leave on it.
        If (winProps.iBasePType = ProductTypes.SlidingDoor2Lite) Then
            rc = GetWindowInstructionValue_Case752_R67202(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The product types compared in these three tests are distinct, so at most one
        ' sliding-door helper runs for a given iBasePType.
        If (winProps.iBasePType = ProductTypes.SlidingDoor3Lite) Then
            rc = GetWindowInstructionValue_Case752_R67204(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If (winProps.iBasePType = ProductTypes.SlidingDoor4Lite) Then
            rc = GetWindowInstructionValue_Case752_R67206(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(84028, 0, 752, 0, 0, 0)
        ' Unlike the dispatches above, these four rules test iPType. Each requires a different
        ' Operating Panel answer, so at most one of "-XOO", "-OOX", "-XOX" or "-OXO" is appended.
        ' Example: a 3-lite unit with "Center Panel Operating Right" gets "-OXO".
        If (winProps.iPType = ProductTypes.SlidingDoor3Lite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") Then

            strTempValue = "-XOO"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84028, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-XOO")

        End If

        oRule.SetMainProperties(84029, 0, 752, 0, 0, 0)
        If (winProps.iPType = ProductTypes.SlidingDoor3Lite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then

            strTempValue = "-OOX"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84029, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-OOX")

        End If

        oRule.SetMainProperties(84030, 0, 752, 0, 0, 0)
        If (winProps.iPType = ProductTypes.SlidingDoor3Lite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") Then

            strTempValue = "-XOX"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84030, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-XOX")

        End If

        oRule.SetMainProperties(84031, 0, 752, 0, 0, 0)
        ' Both center-panel answers map to the same "-OXO" suffix. The answer is read twice only
        ' when the first comparison fails.
        If (winProps.iPType = ProductTypes.SlidingDoor3Lite AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")) Then

            strTempValue = "-OXO"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84031, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-OXO")

        End If

        oRule.SetMainProperties(79943, 0, 752, 0, 0, 0)
        ' The lock type suffix is independent of product type. Any unit whose lock type is "Lift &
        ' Slide Handle" gets "-LS" after any panel suffix.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV25_Hardware_LockTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV25_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then

            strTempValue = "-LS"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(79943, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-LS")

        End If

        oRule.SetMainProperties(84697, 0, 752, 0, 0, 0)
        ' "-i89" is appended when the glass type is "LowE-PLUS" and the series is 4, 5, 22 or 21.
        ' None of these series IDs appears in rule 84953's test, so a window never gets both
        ' "-i89" and "-Di89".
        If ((winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS") OrElse (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS") OrElse (winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS") OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS")) Then

            strTempValue = "-i89"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84697, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-i89")

        End If

        oRule.SetMainProperties(84953, 0, 752, 0, 0, 0)
        ' By precedence, series 2 needs both door model "Prima" and glass type "LowE-PLUS". Series
        ' 19, 23 and 24 need only "LowE-PLUS". Example: series 2 with door model other than
        ' "Prima" and "LowE-PLUS" glass gets no "-Di89".
        If ((winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Condition, "Garden", "Door Model")) = "Prima") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS" OrElse (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS") OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Glass_GlassTypeAnswer", RuleVariableTypes.ATTRIBUTE, winProps.QV14_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "LowE-PLUS")) Then

            strTempValue = "-Di89"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(84953, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "-Di89")

        End If

        ' Example: series 19 with triple glazing and "LowE-PLUS" glass gets base color, exterior
        ' color, assembly, jamb depth, "T", its grille segment, capping, any door segments, then
        ' "-Di89".
        Return rc
    End Function

    ''' <summary>
    ''' Picks the grille-pattern helper for the case where Paint Grilles is "No" and iGAI is 1. The
    ''' iGPI values tested are distinct, so at most one helper runs. Any other iGPI returns rc
    ''' unchanged. No rule properties are set here, so the called helper sets its own.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67097(AssemblyID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV752, winProps As WindowInfo_WNAIV752, oAttributes As BOMLookupRoutineAttributes) As String

        ' Only the iGPI 1 helper's contents appear in this class part. It maps grille color to a
        ' single letter.
        If (winProps.iGPI = 1) Then
            rc = GetWindowInstructionValue_Case752_R67098(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If (winProps.iGPI = 2) Then
            rc = GetWindowInstructionValue_Case752_R67102(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If (winProps.iGPI = 5) Then
            rc = GetWindowInstructionValue_Case752_R67106(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If (winProps.iGPI = 20) Then
            rc = GetWindowInstructionValue_Case752_R67110(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The returned rc is assigned back by the caller, which is how a grille-pattern segment
        ' reaches the final code.
        Return rc
    End Function

    ''' <summary>
    ''' Appends one letter for the grille color: "White" gives "A", "Tan" gives "C", "kaki" gives
    ''' "P". These are exact comparisons against the returned answer, so any other color appends
    ''' nothing and logs nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R67098(AssemblyID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNAIV752, winProps As WindowInfo_WNAIV752, oAttributes As BOMLookupRoutineAttributes) As String
        Dim strTempValue As String

        strTempValue = String.Empty

        oRule.SetMainProperties(67078, 0, 752, 0, 0, 0)
        ' The three color tests compare against different strings, so at most one letter is
        ' appended per call.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Condition, "", "Grille Color")) = "White") Then

            strTempValue = "A"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(67078, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "A")

        End If

        oRule.SetMainProperties(67099, 0, 752, 0, 0, 0)
        ' Each color rule sets its own ID before its test, so history entries are attributed to
        ' 67078, 67099 or 67100 according to which color matched.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Condition, "", "Grille Color")) = "Tan") Then

            strTempValue = "C"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(67099, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "C")

        End If

        oRule.SetMainProperties(67100, 0, 752, 0, 0, 0)
        ' The comparison string is "kaki" exactly as written. A color answer spelled differently
        ' will not match this rule.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.ATTRIBUTE, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.Condition, "", "Grille Color")) = "kaki") Then

            strTempValue = "P"
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(67100, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.Value, BOMHistoryTargets.Window, "P")

        End If

        ' The result is rc with zero or one letter added, and it is returned to the iGPI
        ' dispatcher.
        Return rc
    End Function

End Class
