' Builds bill-of-materials strings for one window, with one private function per instruction case;
' each function returns the text used as a part number or a size. Cases 886 and 887 build a part
' number by concatenating fixed codes and looked-up color codes in a fixed order. The window's
' series decides which pieces are added. Cases 746, 747 and 749 start from a window dimension and
' may pass it to helpers that subtract a fixed deduction. Each case creates its own BOMRule and
' per-case WindowInfo object; helpers take the running value as rc and return the new one, and
' most steps log it to the BOM history.
Imports System
Imports System.Math
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


#Region " Case functions "

    ''' <summary>
    ''' Returns the case-886 part number, built left to right as prefix, "H__", color codes, a
    ''' finish code, "PT", a hardware code, an optional "-2", then "--L". Series 4 gives "R" &amp;
    ''' "H__" &amp; its base color code &amp; "PTTC--L". Series 24 with Paint "Exterior" and base
    ''' color "White (K-1285)" gives "BH__WPTCH-2--L". A series in none of the lists gives just
    ''' "H__PTTC--L".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case886(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Starts empty so that a series with no prefix rule still has a string for the later
        ' appends.
        Dim sPartNumber As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim aGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        aGrilleApp = oWindow.Grilleapp
        ' The rule carries the window, its wrapping and grille app so CSRuleVariableValue can read
        ' this window's prompt answers; the same object is reused by every block below, with its
        ' main properties reset before each one.
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = aGrilleApp

        'empty the local variables 
        Dim sValue As String
        Dim sRawValue As String = String.Empty


        '*****End Rule Processing Code*****
        sValue = ""
        '*****Begin Rule Processing Code*****

        Dim winProps As New WindowInfo_WNAIV886(oWindow) 'Window 
        ' Series 4 and 22 take the prefix "R".
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then

            'add to BOM using literal value 
            sRawValue = "R"

            ' Assigns rather than appends, so the prefix only works as the first step; the two
            ' prefix series lists do not overlap, so at most one prefix is set.
            sPartNumber = sRawValue

            ' The prefix is logged as a value obtained from a rule, while every later step is
            ' logged as an append; the id passed first and the literal passed last must match the
            ' step being applied.
            AddHistoryLogEntryStandardValueRule(70513, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "R") 'R 
        End If
        ' Series 2, 19, 23 and 24 take the prefix "B" instead.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "B"

            sPartNumber = sRawValue

            AddHistoryLogEntryStandardValueRule(70514, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "B") 'B 
        End If

        'add to BOM using literal value 
        sRawValue = "H__"
        ' Appended for every series, so from here on the string always contains at least "H__".
        sPartNumber = sPartNumber & sRawValue
        AddHistoryLogEntryStandardValueRule(70515, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "H__") 'H__ 

        'Base Color, Color / Finish page 
        oRule.SetMainProperties(70516, 0, 886, 0, 0, 0)
        ' SetMainProperties just before this test ties the prompt read and the history entry below
        ' to rule 70516; the same id must be given to AddHistoryLogEntryLookupTableRule.
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 Then

            ' The attribute number 450 set on the rule here is the same "450" requested from
            ' DataAccess below; change both together.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            ' The Base Color prompt answer for this window is the key passed to the attribute
            ' lookup.
            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.ColorFinishSection, "Base Color", "Base Color"))
            '++ IR-251602 get the attribute based on the item number 
            sRawValue = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "450")
            ' The looked-up code is appended unchanged after "H__".
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryLookupTableRule(70516, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "Slider PVC Base Color Code") 'Slider PVC Base Color Code 
        End If
        'Exterior Aluminum Base Color, Color / Finish page 
        oRule.SetMainProperties(86167, 0, 886, 0, 0, 0)
        ' Each Not(...) is true only when the series is 19 (or 24) and the Paint answer is
        ' anything other than "Exterior". In that case the exterior aluminum color code is
        ' appended. For example, series 19 with any non-"Exterior" answer adds the code looked up
        ' from attribute 487.
        If Not (winProps.iSeriesID <> 19 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") OrElse
            Not (winProps.iSeriesID <> 24 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") Then

            ' Lookup attribute 487 here matches the "487" passed to LookupAttribute below.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

            ' Reads the aluminum color under ColorFinishSection, while the test above reads Paint
            ' under UnassignedSection.
            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinishSection, "Base Color", "Exterior Aluminum Base Color"))
            '++ IR-251602 get the attribute based on the item number 
            sRawValue = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "487")
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryLookupTableRule(86167, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified") 'Slider Aluminum Exterior Color Code Simplified 
        End If
        'Interior Operable Finish, Color / Finish page 
        oRule.SetMainProperties(87990, 0, 886, 0, 0, 0)
        ' The mirror of the previous test for series 19 and 24: when Paint is "Exterior", "W" is
        ' appended instead of the aluminum color code. With a consistent Paint answer these series
        ' get one of the two, never both.
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") OrElse
        (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") Then


            'add to BOM using literal value 
            sRawValue = "W"
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(87990, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "W") 'W 
        End If
        'Make Pivot, Test Design page 

        'add to BOM using literal value 
        sRawValue = "PT"
        ' "PT" is appended for every series.
        sPartNumber = sPartNumber & sRawValue

        AddHistoryLogEntryStandardValueRule(70518, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "PT") 'PT 
        'Tilt Control_ Strap, Hardware, Parts, Accessories page 
        If Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "TC"
            ' Series other than 19 and 24 get "TC". The next block gives "CH" to exactly 19 and
            ' 24, so every part number receives exactly one of these two codes.
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(70519, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "TC") 'TC 
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "CH"
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(70520, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "CH") 'CH 
        End If
        'Special Instruction (No Value)
        'Add "-2" to the end of the Item # (No Value) for applicable Glide products on Color/Finish page
        If winProps.iSeriesID = 24 Then

            ' Only series 24 is checked for the "-2" suffix. The helper returns its input
            ' unchanged when the color does not match, so assigning its result never drops what
            ' was built so far.
            sPartNumber = GetWindowInstructionValue_Case886_R89793(AssemblyID, InstructionID, sPartNumber, oRule, winProps)
        End If

        'add to BOM using literal value 
        sRawValue = "--L"
        ' "--L" closes the part number for every series; it is always the last segment, after any
        ' "-2".
        sPartNumber = sPartNumber & sRawValue

        AddHistoryLogEntryStandardValueRule(70521, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "--L") '--L 
        Return sPartNumber

    End Function 'GetWindowInstructionValue_Case886

    ''' <summary>
    ''' Appends "-2" only when the Exterior Aluminum Base Color answer equals one of three listed
    ''' color texts exactly; any other answer leaves rc unchanged and writes no history entry. rc is
    ''' passed ByVal, so the caller must use the returned value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case886_R89793(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV886) As String
        'Add "-2" to the end of the Item # (No Value) for applicable Glide products on Color/Finish page
        Dim sValue As String = String.Empty
        ' Sets the rule id to 89792 on the caller's rule object, so the prompt reads below and the
        ' log entry refer to this rule.
        oRule.SetMainProperties(89792, 0, 886, 0, 0, 0)

        ' The answer is read again for each comparison, and OrElse stops at the first match, so at
        ' most three reads are made.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" OrElse
  CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse
  CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            sValue = "-2"
            rc = rc & sValue

            ' Logged after the append, so the entry records the part number including "-2".
            AddHistoryLogEntryStandardValueRule(89792, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "-2") '-2
        End If

        Return rc

    End Function 'GetWindowInstructionValue_Case886_R89793

    ''' <summary>
    ''' Returns the case-887 part number with the same steps and conditions as case 886. Only its
    ''' rule ids differ (70522 to 70530, 86170, 87992, and 89794 in its helper), and it ends with
    ''' "--R" instead of "--L". For example, series 19 with Paint "Exterior" gives "B" &amp; "H__"
    ''' &amp; "W" &amp; "PT" &amp; "CH" &amp; "--R" = "BH__WPTCH--R". Series 19 takes no "-2" step,
    ''' because only series 24 reaches the helper.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case887(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sPartNumber As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim aGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        aGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = aGrilleApp

        'empty the local variables 
        Dim sValue As String
        Dim sRawValue As String = String.Empty


        '*****End Rule Processing Code*****
        sValue = ""
        '*****Begin Rule Processing Code*****

        Dim winProps As New WindowInfo_WNAIV887(oWindow) 'Window 
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then

            'add to BOM using literal value 
            sRawValue = "R"

            sPartNumber = sRawValue

            AddHistoryLogEntryStandardValueRule(70522, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "R") 'R 
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "B"

            ' As in case 886, the prefix replaces the empty start rather than appending, so these
            ' two blocks must stay ahead of every append.
            sPartNumber = sRawValue

            AddHistoryLogEntryStandardValueRule(70523, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "B") 'B 
        End If

        'add to BOM using literal value 
        sRawValue = "H__"
        sPartNumber = sPartNumber & sRawValue
        AddHistoryLogEntryStandardValueRule(70524, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "H__") 'H__ 

        'Base Color, Color / Finish page 
        oRule.SetMainProperties(70525, 0, 887, 0, 0, 0)
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 Then

            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.ColorFinishSection, "Base Color", "Base Color"))
            '++ IR-251602 get the attribute based on the item number 
            sRawValue = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "450")
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryLookupTableRule(70525, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "Slider PVC Base Color Code") 'Slider PVC Base Color Code 
        End If
        'Exterior Aluminum Base Color, Color / Finish page 
        oRule.SetMainProperties(86170, 0, 887, 0, 0, 0)
        ' True only for series 19 or 24 whose Paint answer is not "Exterior"; other series never
        ' read the Paint prompt here because OrElse stops at the series test.
        If Not (winProps.iSeriesID <> 19 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") OrElse
            Not (winProps.iSeriesID <> 24 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") Then

            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinishSection, "Base Color", "Exterior Aluminum Base Color"))
            '++ IR-251602 get the attribute based on the item number 
            sRawValue = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "487")
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryLookupTableRule(86170, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified") 'Slider Aluminum Exterior Color Code Simplified 
        End If
        'Interior Operable Finish, Color / Finish page 
        oRule.SetMainProperties(87992, 0, 887, 0, 0, 0)
        ' The "Exterior" counterpart of the test above; it appends "W" for series 19 and 24
        ' instead of an aluminum color code.
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") OrElse
        (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Prompt, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.UnassignedSection, "Color / Finish", "Paint")) = "Exterior") Then


            'add to BOM using literal value 
            sRawValue = "W"
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(87992, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "W") 'W 
        End If
        'Make Pivot, Test Design page 

        'add to BOM using literal value 
        sRawValue = "PT"
        sPartNumber = sPartNumber & sRawValue

        AddHistoryLogEntryStandardValueRule(70527, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "PT") 'PT 
        'Tilt Control_ Strap, Hardware, Parts, Accessories page 
        If Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "TC"
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(70528, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "TC") 'TC 
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then

            'add to BOM using literal value 
            sRawValue = "CH"
            sPartNumber = sPartNumber & sRawValue

            AddHistoryLogEntryStandardValueRule(70529, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "CH") 'CH 
        End If
        'Special Instruction (No Value)
        'Add "-2" to the end of the Item # (No Value) for applicable Glide products on Color/Finish page
        If winProps.iSeriesID = 24 Then

            ' As in case 886, the helper is called only for series 24 and appends "-2" only for
            ' the three listed aluminum colors.
            sPartNumber = GetWindowInstructionValue_Case887_R89795(AssemblyID, InstructionID, sPartNumber, oRule, winProps)
        End If

        'add to BOM using literal value 
        sRawValue = "--R"
        ' "--R" is the last segment for every series and is appended after any "-2".
        sPartNumber = sPartNumber & sRawValue

        AddHistoryLogEntryStandardValueRule(70530, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "--R") '--R 
        Return sPartNumber

    End Function 'GetWindowInstructionValue_Case887

    ''' <summary>
    ''' Same test as the case-886 helper, logged under rule 89794. rc comes back unchanged unless
    ''' the aluminum color text matches exactly.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case887_R89795(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV887) As String
        'Add "-2" to the end of the Item # (No Value) for applicable Glide products on Color/Finish page
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(89794, 0, 887, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" OrElse
  CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse
  CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Prompt, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.UnassignedSection, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            sValue = "-2"
            rc = rc & sValue

            AddHistoryLogEntryStandardValueRule(89794, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendStandardValueToPartNumber, BomHistoryTargets.PartNumber, "-2") '-2
        End If

        Return rc

    End Function 'GetWindowInstructionValue_Case887_R89795

    ''' <summary>
    ''' Returns the case-747 size: the window's Frame Width as a string, less a fixed deduction
    ''' chosen by series. Series 1 subtracts 2.6875; series 2, 4, 5, 6, 19, 21, 22, 23 and 24
    ''' subtract 2.625. The lists do not overlap, so at most one deduction applies, and other series
    ''' get the width unchanged. A width of 36 gives 33.3125 for series 1 and 33.375 for series 4,
    ''' as formatted by SingleToString.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case747(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sPartNumber As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim aGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        aGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = aGrilleApp

        'Calculate the size value 
        Dim sSize As String = String.Empty


        '*****End Rule Processing Code*****
        Dim winProps As New WindowInfo_WNAIV747(oWindow) 'Window 
        ' Identifies the window and assembly for GetWindowDimensionValue; it is also handed on to
        ' both deduction helpers.
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Get width from window ( same as frame width ) 
        sSize = GetWindowDimensionValue(attributes, "Frame Width") 'Frame Width 
        ' The dimension string is the starting value. The helpers parse it back to a number, so
        ' the deduction applies only if FormatAsSingle accepts this text.
        sPartNumber = sSize 'Frame Width 
        AddHistoryLogEntryVirtualFunctionRule(66826, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "Get Dimension Value (Window)", "Frame Width")
        If winProps.iSeriesID = 1 Then
            ' The helper's return replaces the width, so the later series test sees the
            ' already-reduced value; the two series lists are disjoint, so no width is reduced
            ' twice.
            sPartNumber = GetWindowInstructionValue_Case747_R67223(AssemblyID, InstructionID, sPartNumber, oRule, winProps, attributes)
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then 'Series 

            'subtract literal value from size 
            sPartNumber = GetWindowInstructionValue_Case747_R80267(AssemblyID, InstructionID, sPartNumber, oRule, winProps, attributes)
        End If

        Return sPartNumber


    End Function 'GetWindowInstructionValue_Case747

    ''' <summary>
    ''' Subtracts 2.6875 from rc when both parse as Single. If rc does not parse and is empty, it
    ''' becomes the m_sError text for rule 66830. A non-empty rc that does not parse passes through
    ''' unchanged. The history entry is written in all three cases, so the log shows either the new
    ''' size or the error text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case747_R67223(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV747, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'subtract literal value from size 
        Dim sFirstValue, sSecondValue As Single
        Dim sValue As String = String.Empty
        ' Both start at zero so the Single locals hold a defined value before FormatAsSingle
        ' receives them.
        sFirstValue = 0.0
        sSecondValue = 0.0

        If True Then
            sValue = "2.6875" 'Amount 
            ' The subtraction runs only when FormatAsSingle reports success and leaves the parsed
            ' width in sFirstValue.
            If FormatAsSingle(rc, sFirstValue) Then
                If FormatAsSingle(sValue, sSecondValue) Then
                    ' 2.6875 is 43/16, an exact binary fraction, so for whole-number widths of
                    ' ordinary size the Single subtraction is exact; for example, 36 becomes
                    ' 33.3125.
                    sFirstValue -= sSecondValue
                    rc = SingleToString(sFirstValue)
                Else
                    ' Reached only if the literal amount itself fails to parse; rc is then
                    ' replaced by that literal.
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' The rule id in the message matches the id logged below, so the error text can be
                ' traced to this rule.
                rc = String.Format(m_sError, "66830", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(66830, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractLiteralValueFromWindowSize, BomHistoryTargets.PartNumber, "2.6875") '2.6875 
        End If

        Return rc

    End Function 'GetWindowInstructionValue_Case747_R67223

    ''' <summary>
    ''' Works like the 2.6875 helper but subtracts 2.625 and uses rule id 80266 for both its error
    ''' text and its history entry. For example, 48 becomes 45.375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case747_R80267(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV747, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'subtract literal value from size 
        Dim sFirstValue, sSecondValue As Single
        Dim sValue As String = String.Empty
        sFirstValue = 0.0
        sSecondValue = 0.0

        If True Then
            sValue = "2.625" 'Amount 
            ' As above, an unparseable but non-empty rc is kept as it is and still logged.
            If FormatAsSingle(rc, sFirstValue) Then
                If FormatAsSingle(sValue, sSecondValue) Then
                    ' 2.625 is 21/8, so whole-number widths of ordinary size subtract exactly in
                    ' Single.
                    sFirstValue -= sSecondValue
                    rc = SingleToString(sFirstValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc, such as an empty frame width, produces the m_sError text for rule
                ' 80266 instead of a size.
                rc = String.Format(m_sError, "80266", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(80266, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractLiteralValueFromWindowSize, BomHistoryTargets.PartNumber, "2.625") '2.625 
        End If

        Return rc

    End Function 'GetWindowInstructionValue_Case747_R80267

    ''' <summary>
    ''' Returns the case-746 size: the window's Frame Width as a string, reduced by 2.6875 only for
    ''' series 1 through its helper under rule 66831. Every other series gets the frame width
    ''' unchanged; for example, a width of 48 becomes 45.3125 for series 1.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case746(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sPartNumber As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim aGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        aGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = aGrilleApp

        'Calculate the size value 
        Dim sSize As String = String.Empty


        '*****End Rule Processing Code*****
        Dim winProps As New WindowInfo_WNAIV746(oWindow) 'Window 
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Get width from window ( same as frame width ) 
        sSize = GetWindowDimensionValue(attributes, "Frame Width") 'Frame Width 
        sPartNumber = sSize 'Frame Width 
        AddHistoryLogEntryVirtualFunctionRule(66827, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "Get Dimension Value (Window)", "Frame Width")
        If winProps.iSeriesID = 1 Then
            ' The helper gets the current width as rc, and its result replaces it.
            sPartNumber = GetWindowInstructionValue_Case746_R67226(AssemblyID, InstructionID, sPartNumber, oRule, winProps, attributes)
        End If

        Return sPartNumber


    End Function 'GetWindowInstructionValue_Case746

    ''' <summary>
    ''' Same parse, subtract and log steps as the case-747 helper for 2.6875, under rule id 66831.
    ''' An empty rc yields the m_sError text, and a non-empty unparseable rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case746_R67226(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV746, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'subtract literal value from size 
        Dim sFirstValue, sSecondValue As Single
        Dim sValue As String = String.Empty
        sFirstValue = 0.0
        sSecondValue = 0.0

        If True Then
            sValue = "2.6875" 'Amount 
            ' Subtracts only when both the width and the literal parse; the result is turned back
            ' into text by SingleToString.
            If FormatAsSingle(rc, sFirstValue) Then
                If FormatAsSingle(sValue, sSecondValue) Then
                    sFirstValue -= sSecondValue
                    rc = SingleToString(sFirstValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' The rule id placed in the error text matches the history entry written next.
                rc = String.Format(m_sError, "66831", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(66831, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractLiteralValueFromWindowSize, BomHistoryTargets.PartNumber, "2.6875") '2.6875 
        End If

        Return rc

    End Function 'GetWindowInstructionValue_Case746_R67226

    ''' <summary>
    ''' Returns the case-749 value, starting from an empty string. Series 1 hands that empty string
    ''' to a helper. Series 18 takes the Frame Height as changed by DecreaseWindowDimensionValue
    ''' with the amount "2". Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case749(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sPartNumber As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim aGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        aGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = aGrilleApp

        'Calculate the size value 
        Dim sSize As String = String.Empty


        '*****End Rule Processing Code*****
        Dim winProps As New WindowInfo_WNAIV749(oWindow) 'Window 
        Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'handling for Horizontal Sliding Window (Series 1) and Bi-Fold Door (Series 18)
        If winProps.iSeriesID = 1 Then
            ' Unlike cases 746 and 747, no dimension is read first, so the helper receives the
            ' empty sPartNumber as its starting value.
            sPartNumber = GetWindowInstructionValue_Case749_R68339(AssemblyID, InstructionID, sPartNumber, oRule, winProps, attributes)
        End If
        ' NOTE: there was no rule for getting a value for the frame height value for the case of Bi-Fold Doors (Series 18), 
        'so the frame height was left blank; the following code will implement the high-level algorithm for getting the value
        'and then will subtract the deduction
        If winProps.iSeriesID = 18 Then
            'always use the frame height for subtractions for Bi-Fold Doors (Series 18)
            sSize = DecreaseWindowDimensionValue(attributes, "Frame Height", "2")
            ' Replaces rather than appends. Series 1 and 18 are different values, so the two
            ' branches never both run.
            sPartNumber = sSize
            ' Logs the function name, the dimension name and the amount passed to
            ' DecreaseWindowDimensionValue, so the history entry shows how the height was
            ' obtained.
            AddHistoryLogEntryVirtualFunctionRule(68340, sPartNumber, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueObtainedFromRule, BomHistoryTargets.PartNumber, "Decrease Dimension Value (Window)", "Frame Height", "2")
        End If

        ' Empty unless the series is 1 or 18.
        Return sPartNumber


    End Function 'GetWindowInstructionValue_Case749


#End Region 'Case functions


#Region "\Prodser 21 Case functions "


#End Region '\Prodser 21 Case functions 


End Class
