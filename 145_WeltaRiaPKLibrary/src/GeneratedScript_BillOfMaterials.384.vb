' Builds bill-of-materials part ID strings for a window, one private function per numbered case,
' each returning the text it assembles. Every case function collects the window's parent wrapping
' and grille app into a BOMRule, then starts the result with a fixed prefix and appends lookup
' codes and fixed suffixes in a set order. After each piece is added, a history log call records
' the rule number, the running part ID and whether the step started the value or appended to it.
' Cases 562 and 563 choose a helper by the window's series ID and return whatever that helper
' builds, and helpers can call further helpers. Because each helper replaces its ByVal rc argument
' with its own prefix, the value handed in is discarded.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Aug 07 Front & Back View Migration Phase 1 GetWindowBOMPartIDValuerelated GetWindowPartIDValue_Case569 - GetWindowPartIDValue_Case563"
    ' Graphite Frame (gray color)
    Private Function GetWindowPartIDValue_Case569(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        ' The function name doubles as the result variable, so it starts empty. The If True block
        ' always runs, so this case always returns "MASTERGRAIN_PTO".
        GetWindowPartIDValue_Case569 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        ' SourceWindow is dereferenced here without a check, so callers must pass a window; every
        ' case function in this file has the same precondition.
        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String = String.Empty

        If True Then
            strPartNo = "MASTERGRAIN_PTO"
            GetWindowPartIDValue_Case569 = strPartNo

            ' The log is written after the value is set, so it records the final part ID along
            ' with rule 76088 and the _New action. The two -1 arguments sit in the same positions
            ' in every history call in this file.
            AddHistoryLogEntryStandardValueRule(76088, GetWindowPartIDValue_Case569, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "MASTERGRAIN_PTO")
        End If
    End Function
    ' Graphite Frame (Bore color)
    Private Function GetWindowPartIDValue_Case570(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        ' Same shape as case 569: the result is always "MASONITE_PTO", logged under rule 76125.
        GetWindowPartIDValue_Case570 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String = String.Empty

        If True Then
            strPartNo = "MASONITE_PTO"
            GetWindowPartIDValue_Case570 = strPartNo

            AddHistoryLogEntryStandardValueRule(76125, GetWindowPartIDValue_Case570, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "MASONITE_PTO")
        End If
    End Function
    ' VSTJ
    Private Function GetWindowPartIDValue_Case558(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case558 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        ' The per-case WindowInfo object reads this window's quote answers, such as the frame
        ' options color used below, into properties passed to the rule variables.
        Dim w As New WindowInfo_WNPC558(oWin)

        If True Then
            'Add the Prefix code            
            strPartNo = "HV___"
            ' Plain assignment rather than &= makes the prefix the start of the part ID, which is
            ' why this step logs _New and every later step logs Appended.
            GetWindowPartIDValue_Case558 = strPartNo
            AddHistoryLogEntryStandardValueRule(73457, GetWindowPartIDValue_Case558, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "HV___")

            'QV2  Color/Finish : Frame  Options Color
            oRule.SetMainProperties(73458, 0, 0, 558, 0, 0) 'GroupID,BOID,SectionID
            ' SetMainProperties on the line above selects rule 73458 before the lookup runs, and
            ' the same number is then passed to the lookup-table history entry, so log entries can
            ' be matched to rules.
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)") 'Table ID, Column ID
            ' RuleSections.SelectedValue returns the selected answer for Frame Options Color, and
            ' that result is used as the lookup key rather than compared as text.
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuoteValue, w.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.SelectedValue, "Color / Finish", "Frame Options Color"))
            ' The column argument "382" is the same column ID passed to SetLookupProperties;
            ' change both together if the code column moves.
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "382")
            GetWindowPartIDValue_Case558 &= strPartNo
            AddHistoryLogEntryLookupTableRule(73458, GetWindowPartIDValue_Case558, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")

            ' Add the Ending code
            strPartNo = "VSTJ"
            ' The finished value is "HV___" followed by the looked-up frame color code, then
            ' "VSTJ"; for example, a code of "WH" gives "HV___WHVSTJ".
            GetWindowPartIDValue_Case558 &= strPartNo
            AddHistoryLogEntryStandardValueRule(73459, GetWindowPartIDValue_Case558, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "VSTJ")

        End If
    End Function
    ' Sill Triangle (Sill Color)
    Private Function GetWindowPartIDValue_Case559(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case559 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        ' Follows case 558 but reads the sill finish answer, giving "HH___" + sill finish code
        ' (table 438, column 535) + "STS".
        Dim w As New WindowInfo_WNPC559(oWin)

        If True Then
            'Add the Prefix code            
            strPartNo = "HH___"
            GetWindowPartIDValue_Case559 = strPartNo
            AddHistoryLogEntryStandardValueRule(73460, GetWindowPartIDValue_Case559, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "HH___")

            'QV2  Color/Finish : Frame  Sill Finish
            oRule.SetMainProperties(73461, 0, 0, 559, 0, 0) 'GroupID,BOID,SectionID
            oRule.SetLookupProperties(438, 535, "Frame Sill Finish Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.QuoteValue, w.QV2_Frame_SillFinishAnswer, RuleSections.SelectedValue, "Frame", "Sill Finish"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "535")
            GetWindowPartIDValue_Case559 &= strPartNo
            AddHistoryLogEntryLookupTableRule(73461, GetWindowPartIDValue_Case559, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame Sill Finish Code")

            ' Add the Ending code
            strPartNo = "STS"
            GetWindowPartIDValue_Case559 &= strPartNo
            ' Each history call takes the value after the append, so rule 73462 logs the complete
            ' part ID.
            AddHistoryLogEntryStandardValueRule(73462, GetWindowPartIDValue_Case559, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "STS")
        End If
    End Function
    ''' <summary>
    ''' Builds "AV__" + PVC base color code + "APFP--", then adds an L or R operating-side letter
    ''' and an optional "-23". Each check after the If True block calls SetMainProperties first so
    ''' it is evaluated and logged under its own rule number.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case560(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case560 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        Dim w As New WindowInfo_WNPC560(oWin)

        If True Then
            'For every part - Add the Prefix code
            strPartNo = "AV__"
            GetWindowPartIDValue_Case560 = strPartNo
            AddHistoryLogEntryStandardValueRule(74212, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "AV__")

            'QV2  Frame : Base Color
            oRule.SetMainProperties(74213, 0, 0, 560, 0, 0) 'GroupID,BOID,SectionID
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") 'Table ID, Column ID
            ' Base color answer resolved as SelectedValue, then looked up in table 386, column
            ' 450.
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuoteValue, w.QV2_BaseColor_BaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "450")
            GetWindowPartIDValue_Case560 &= strPartNo
            AddHistoryLogEntryLookupTableRule(74213, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider PVC Base Color Code")

            'For every part - Add the ending code
            strPartNo = "APFP--"
            GetWindowPartIDValue_Case560 &= strPartNo
            ' Rule 80386 logs the ending code, although the other fixed steps in this block use
            ' numbers near 74212.
            AddHistoryLogEntryStandardValueRule(80386, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "APFP--")

        End If

        ' Rule 74213 is still the active main rule until this call, so without it the
        ' operating-panel check would run under the lookup rule.
        oRule.SetMainProperties(74218, 0, 0, 560, 0, 0)

        ' RuleSections.OptionValue yields the answer's option text, which is compared to a display
        ' string. Both this check and the next one read the same answer against different strings,
        ' so at most one of "L" or "R" is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuoteValue, w.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.OptionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
            strPartNo = "L"
            GetWindowPartIDValue_Case560 &= strPartNo
            AddHistoryLogEntryStandardValueRule(74218, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "L")
        End If
        oRule.SetMainProperties(74219, 0, 0, 560, 0, 0)

        ' For example, with "Center Panel Operating Right" and a base color code "WH", the value
        ' becomes "AV__WHAPFP--R" before the series check.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuoteValue, w.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.OptionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            strPartNo = "R"
            GetWindowPartIDValue_Case560 &= strPartNo
            AddHistoryLogEntryStandardValueRule(74219, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "R")
        End If

        ' Series IDs 21 through 24 add "-23" with no other condition. Case 563 also requires a
        ' call height of 81.
        If w.iSeriesID = 21 OrElse w.iSeriesID = 22 OrElse w.iSeriesID = 23 OrElse w.iSeriesID = 24 Then
            strPartNo = "-23"
            GetWindowPartIDValue_Case560 &= strPartNo
            AddHistoryLogEntryStandardValueRule(90211, GetWindowPartIDValue_Case560, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "-23")
        End If
    End Function
    ''' <summary>
    ''' Same steps and output as case 560 (prefix, base color code, "APFP--", L or R, and "-23" for
    ''' series 21–24), but logged under a different set of rule numbers: 74215, 74216, 86831, 86833,
    ''' 86834 and 90212.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case561(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case561 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        Dim w As New WindowInfo_WNPC561(oWin)

        If True Then
            'For every part - Add the Prefix code
            strPartNo = "AV__"
            GetWindowPartIDValue_Case561 = strPartNo
            AddHistoryLogEntryStandardValueRule(74215, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "AV__")

            'QV2  Frame : Base Color
            oRule.SetMainProperties(74216, 0, 0, 561, 0, 0) ' GroupID, BOID, SectionID
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuoteValue, w.QV2_BaseColor_BaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "450")
            GetWindowPartIDValue_Case561 &= strPartNo
            AddHistoryLogEntryLookupTableRule(74216, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider PVC Base Color Code")

            'For every part - Add the ending code
            strPartNo = "APFP--"
            GetWindowPartIDValue_Case561 &= strPartNo
            AddHistoryLogEntryStandardValueRule(86831, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "APFP--")

        End If

        oRule.SetMainProperties(86833, 0, 0, 561, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuoteValue, w.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.OptionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
            strPartNo = "L"
            GetWindowPartIDValue_Case561 &= strPartNo
            AddHistoryLogEntryStandardValueRule(86833, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "L")
        End If

        oRule.SetMainProperties(86834, 0, 0, 561, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuoteValue, w.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.OptionValue, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            strPartNo = "R"
            GetWindowPartIDValue_Case561 &= strPartNo
            AddHistoryLogEntryStandardValueRule(86834, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "R")
        End If

        ' Series 21–24 append "-23" and log it under rule 90212.
        If w.iSeriesID = 21 OrElse w.iSeriesID = 22 OrElse w.iSeriesID = 23 OrElse w.iSeriesID = 24 Then
            strPartNo = "-23"
            GetWindowPartIDValue_Case561 &= strPartNo
            AddHistoryLogEntryStandardValueRule(90212, GetWindowPartIDValue_Case561, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "-23")
        End If
    End Function
    ' Slider aluminum   _AV__ or _TV__
    Private Function GetWindowPartIDValue_Case562(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Chooses one of three builders by series ID. The three conditions cover every ID exactly
        ' once: 1, 18, and everything else.
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case562 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim w As New WindowInfo_WNPC562(oWin)

        ' Any series other than 1 and 18, including 24, goes to the "AV__" builder.
        If w.iSeriesID <> 18 AndAlso w.iSeriesID <> 1 Then
            'V
            GetWindowPartIDValue_Case562 = GetWindowPartIDValue_Case562_R83786(AssemblyID, PartID, GetWindowPartIDValue_Case562, oRule, w)
        End If

        ' Series 1 builds "TV__" + exterior aluminum color code + "CSA".
        If w.iSeriesID = 1 Then
            'T
            GetWindowPartIDValue_Case562 = GetWindowPartIDValue_Case562_R83797(AssemblyID, PartID, GetWindowPartIDValue_Case562, oRule, w)
        End If

        ' Series 18 builds "LV__" + interior aluminum color code + "CCSA".
        If w.iSeriesID = 18 Then
            'L
            GetWindowPartIDValue_Case562 = GetWindowPartIDValue_Case562_R83798(AssemblyID, PartID, GetWindowPartIDValue_Case562, oRule, w)
        End If

    End Function
    ''' <summary>
    ''' For series 24 the "V" marker and PVC base color are replaced by the exterior aluminum color
    ''' code. Series 24 result: "AV__" + exterior code + "CSA", optionally "-2". Any other series:
    ''' "AV__V" + PVC code + "CSA".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case562_R83786(AssemblyID As Integer, PartID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC562) As String 'Both

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        If True Then
            'Add the Prefix code
            strPartNo = "AV__"
            ' Overwrites the incoming rc, so the caller's current value never becomes part of the
            ' result.
            rc = strPartNo
            AddHistoryLogEntryStandardValueRule(89960, rc, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "AV__")

        End If

        If winProps.iSeriesID <> 24 Then
            strPartNo = "V"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(89963, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "V")

            oRule.SetMainProperties(89962, 0, 0, 562, 0, 0) 'GroupID,BOID,SectionID
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "450")
            rc &= strPartNo
            AddHistoryLogEntryLookupTableRule(89962, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        ' This sets rule 89964 before the series test, so for non-24 series it becomes the active
        ' rule without being logged.
        oRule.SetMainProperties(89964, 0, 0, 562, 0, 0)

        If winProps.iSeriesID = 24 Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Exterior Aluminum Base Color"))
            ' "451" matches the column passed to SetLookupProperties for the exterior aluminum
            ' table 387.
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "451")
            rc &= strPartNo
            AddHistoryLogEntryLookupTableRule(89964, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider Aluminum Exterior Color Code")

        End If

        If True Then
            strPartNo = "CSA"
            rc &= strPartNo
            ' "CSA" is appended for every series that reaches this builder, after whichever color
            ' code was chosen.
            AddHistoryLogEntryStandardValueRule(74231, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "CSA")
        End If

        oRule.SetMainProperties(89965, 0, 0, 562, 0, 0)


        ' AndAlso binds tighter than OrElse, so this reads as Black OR Commercial Brown OR (White
        ' AND paint is none of the three listed options). Example: series 24 with Black always
        ' gets "-2". Series 24 with White and paint "Exterior" does not. Series 24 with White and
        ' any other paint answer does. The answer is reevaluated for each comparison, and rule
        ' 89965 is active for all of them.
        If (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.OptionValue, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.OptionValue, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.OptionValue, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.OptionValue, "Color / Finish", "Paint")) <> "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.OptionValue, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.QuoteValue, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.OptionValue, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
            strPartNo = "-2"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(89965, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "-2")
        End If

        ' Unlike the case functions, the helpers return rc explicitly because they build into the
        ' parameter rather than the function name.
        Return rc

    End Function
    ''' <summary>
    ''' Handles series 1 only. Every step runs unconditionally, giving "TV__" + exterior aluminum
    ''' color code + "CSA" under rules 83794 to 83796.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case562_R83797(AssemblyID As Integer, PartID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC562) As String 'TSL_SERIES only

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        If True Then
            'Add the Prefix code
            strPartNo = "TV__"
            ' Starts a fresh value from the prefix, discarding the passed-in rc.
            rc = strPartNo
            AddHistoryLogEntryStandardValueRule(83794, rc, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "TV__")

            oRule.SetMainProperties(83795, 0, 0, 562, 0, 0) 'GroupID,BOID,SectionID
            ' Uses the same table 387 and column 451 as the series 24 path of the "AV__" builder,
            ' but under rule 83795.
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Exterior Aluminum Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "451")
            rc &= strPartNo
            AddHistoryLogEntryLookupTableRule(83795, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider Aluminum Exterior Color Code")

            strPartNo = "CSA"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(83796, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "CSA")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Handles series 18 only. It gives "LV__" + interior aluminum color code from table 389,
    ''' column 453 + "CCSA", with the prefix logged as rule 83799 and the lookup and suffix as 84699
    ''' and 84701.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case562_R83798(AssemblyID As Integer, PartID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC562) As String 'Crystal Clear only

        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        If True Then
            'Add the Prefix code
            strPartNo = "LV__"
            rc = strPartNo
            AddHistoryLogEntryStandardValueRule(83799, rc, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "LV__")

            oRule.SetMainProperties(84699, 0, 0, 562, 0, 0) 'GroupID,BOID,SectionID
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV6_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Interior Aluminum Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "453")
            rc &= strPartNo
            AddHistoryLogEntryLookupTableRule(84699, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider Aluminum Interior Color Code Simplified")

            strPartNo = "CCSA"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(84701, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "CCSA")

        End If

        Return rc

    End Function

    ''' <summary>
    ''' Chooses between two builders by series ID. Series 1 and 18 go to one, and every other ID
    ''' goes to the other, so exactly one runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case563(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As BOMRule
        Dim oWin As AWindow

        GetWindowPartIDValue_Case563 = String.Empty
        oWin = SourceWindow

        Dim oWrap As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        oApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim w As New WindowInfo_WNPC563(oWin)

        ' Any series other than 1 and 18 builds "AV__" + PVC base color code + "ACOA--L", with a
        ' possible "-23".
        If w.iSeriesID <> 1 AndAlso w.iSeriesID <> 18 Then
            'V
            GetWindowPartIDValue_Case563 = GetWindowPartIDValue_Case563_R83753(AssemblyID, PartID, GetWindowPartIDValue_Case563, oRule, w)
        End If

        ' Series 1 and 18 are delegated to GetWindowPartIDValue_Case563_R83765, which gets the
        ' same rule object and window info.
        If w.iSeriesID = 18 OrElse w.iSeriesID = 1 Then
            'TSL_SERIES and LP_LINE
            GetWindowPartIDValue_Case563 = GetWindowPartIDValue_Case563_R83765(AssemblyID, PartID, GetWindowPartIDValue_Case563, oRule, w)
        End If

    End Function

    ' "_AV__ACOA--L" + "-23"
    Private Function GetWindowPartIDValue_Case563_R83753(AssemblyID As Integer, PartID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC563) As String

        ' Builds the base value first, then hands the finished string to the call-height helper,
        ' so any "-23" is always last.
        Dim strPartNo As String
        strPartNo = String.Empty
        Dim strLookup As String = ""

        If True Then
            'For every Part,Add the Prefix code        
            strPartNo = "AV__"
            rc = strPartNo
            AddHistoryLogEntryStandardValueRule(74236, rc, AssemblyID, -1, PartID, -1, BomHistoryActions._New, BomHistoryTargets.PartID, "AV__")

            'QV2_BaseColor_BaseColorAnswer   Frame Base Color                                              
            oRule.SetMainProperties(74237, 0, 0, 563, 0, 0) 'GroupID,BOID,SectionID
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") 'Table ID, Column ID
            strLookup = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuoteValue, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.SelectedValue, "Base Color", "Base Color"))
            strPartNo = DataAccess.LookupAttribute(strLookup, String.Empty, String.Empty, "450")
            ' The PVC base color code from table 386, column 450 sits between the prefix and the
            ' fixed "ACOA--L" ending.
            rc &= strPartNo
            AddHistoryLogEntryLookupTableRule(74237, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Slider PVC Base Color Code")

            'For every Part,Add the ending code
            strPartNo = "ACOA--L"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(80385, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "ACOA--L")
        End If

        'If (Series 21-24) AND Slider LP - Type A AND Call Height is equal to 81". 
        'Then add '-23(Variable12) to the end of the part number.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ' Only series 21–24 reach the height check. The helper returns rc unchanged when the
            ' height does not match, so reassigning it here is safe either way.
            rc = GetWindowPartIDValue_Case563_R90208(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Example: series 22, base color code "WH", call height 81 gives "AV__WHACOA--L-23"; the
        ' same window with any other height gives "AV__WHACOA--L".
        Return rc

    End Function
    ''' <summary>
    ''' Appends "-23" only when the call height value equals 81, logged under rule 90207. Otherwise
    ''' it returns the input string untouched and writes no log entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case563_R90208(AssemblyID As Integer, PartID As Integer, ByVal rc As String, oRule As BOMRule, winProps As WindowInfo_WNPC563) As String
        Dim strPartNo As String = String.Empty
        ' Option Strict Off allows this comparison to use implicit conversion of
        ' DV3_CallHeightValue to match the integer literal 81.
        If winProps.DV3_CallHeightValue = 81 Then
            strPartNo = "-23"
            rc &= strPartNo
            AddHistoryLogEntryStandardValueRule(90207, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "-23")
        End If
        Return rc
    End Function
#End Region
End Class
