' Builds bill-of-materials part-number strings for specific window configurations, using each
' window's question answers and, for some rules, attribute lookup tables. Each case entry method
' wraps the window, its parent wrapping and its grille app in a BOMRule, builds the matching
' WindowInfo object and picks rule helpers by series ID. Each helper then builds the part number
' step by step: it starts a prefix, appends color codes and suffixes, and returns the string.
' After each change a history entry is logged with the rule id, the part number so far, whether
' the step replaced or appended, and the literal or lookup used. The shared BOMRule is re-pointed
' with SetMainProperties, or SetLookupProperties, before each answer is read.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Part ID Functions to Replace in Base Script "

    ''' <summary>
    ''' Gets the window part ID value_ case576_ r86314.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case576_R86314(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC576) As String
        ' Appends a two-letter color suffix to the incoming part number. It checks each color rule
        ' in turn against the window's base color answers. The first four checks all read the same
        ' exterior aluminum answer, so at most one of them fires. The white and cream white checks
        ' read other answers, so one call can append more than one suffix.
        Dim sValue As String = String.Empty
        ' The same oRule is reused for every check, and its main properties are reset to the rule
        ' id first, so each answer is read under the rule that will be logged if it matches.
        oRule.SetMainProperties(86315, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            sValue = "BR"
            ' rc is passed ByVal, so appending here only changes the local copy that the function
            ' returns; the caller must use the return value.
            rc = rc & sValue
            ' The log call comes after the concatenation, so the entry records the part number as
            ' it now stands, with "BR" already on the end.
            AddHistoryLogEntryStandardValueRule(86315, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "BR")
        End If
        oRule.SetMainProperties(86317, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            sValue = "BK"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86317, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "BK")
        End If
        oRule.SetMainProperties(86316, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
            sValue = "SL"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86316, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "SL")
        End If
        oRule.SetMainProperties(86332, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            sValue = "AN"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86332, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "AN")
        End If
        oRule.SetMainProperties(86313, 0, 0, 576, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as four alternatives. Series other than
        ' 19 and 24 use the QV5 base color answer. Series 19 uses the QV4 exterior answer for
        ' "White #141". Series 24 uses the QV4 answer for either "White #141" or "White (K-1285)".
        ' Example: series 5 with QV4 "Black (A23)" and QV5 "White #141" ends with "BKWH".
        If winProps.iSeriesID <> 19 AndAlso (winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV5_BaseColor_BaseColorAnswer, 0, "Base Color", "Base Color")) = "White #141") OrElse (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White #141") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White #141") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            sValue = "WH"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86313, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "WH")
        End If
        oRule.SetMainProperties(86324, 0, 0, 576, 0, 0)
        ' This reads QV5 for every series except 19, series 24 included. A series 24 window with
        ' QV4 "White #141" and QV5 "Cream White #137" therefore gets "WH" and then "PR".
        If winProps.iSeriesID <> 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV5_BaseColor_BaseColorAnswer, 0, "Base Color", "Base Color")) = "Cream White #137" Then
            sValue = "PR"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86324, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "PR")
        End If
        ' Example: incoming "X" with QV4 "Slate (A33)", on series 19, gives "XSL". If no check
        ' matches, the incoming string comes back unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case576_ r86319.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case576_R86319(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC576) As String
        ' Appends color suffixes from two answers, the exterior color (QV6) and the paint color
        ' (QV7). Each named color matches if either answer equals it. "PR" is the fallback, used
        ' only when no named color matched.
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(86321, 0, 0, 576, 0, 0)
        ' Because either answer can match, a window whose exterior and paint colors differ can
        ' collect two suffixes. They are appended in a fixed order: BR, BK, SL, WH, then PR.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" Then
            sValue = "BR"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86321, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "BR")
        End If
        oRule.SetMainProperties(86322, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-23 gentek black" Then
            sValue = "BK"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86322, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "BK")
        End If
        oRule.SetMainProperties(86323, 0, 0, 576, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "A-33 gentek slate" Then
            sValue = "SL"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86323, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "SL")
        End If
        oRule.SetMainProperties(86320, 0, 0, 576, 0, 0)
        ' Example: QV6 "A-23 gentek black" with QV7 "White #141" matches here after the BK rule,
        ' giving "…BKWH".
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) = "White #141" Then
            sValue = "WH"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86320, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "WH")
        End If
        oRule.SetMainProperties(86318, 0, 0, 576, 0, 0)
        ' This condition is exactly the negation of the four checks above, since each answer must
        ' differ from all four named colors. "PR" is therefore appended if and only if none of BR,
        ' BK, SL or WH was appended, including when both answers are empty.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) <> "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV7_ColorFinish_PaintColorAnswer, 0, "Color / Finish", "Paint Color")) <> "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) <> "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV6_ColorFinish_ExteriorColorAnswer, 0, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" Then
            sValue = "PR"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86318, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "PR")
        End If
        ' Example: incoming "X", QV6 "A-19 gentek commercial brown", QV7 "Other" gives "XBR". With
        ' both answers outside the four names, the result is "XPR".
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case566.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case566(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Entry point for case 566. It starts from an empty part number and hands off to one of
        ' two rule helpers, chosen by series.
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        ' The WindowInfo object for this case supplies the series ID and the answer values that
        ' the helpers pass to CSRuleVariableValue.
        Dim winProps As New WindowInfo_WNPC566(oWin)
        ' These two conditions are complements, so exactly one helper runs. Series 1 and 18 go to
        ' R83793; every other series goes to R83787.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowPartIDValue_Case566_R83787(AssemblyID, PartID, rc, oRule, winProps)
        End If
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowPartIDValue_Case566_R83793(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case566_ r83787.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case566_R83787(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC566) As String
        ' Non-slider path for case 566. It always returns the fixed string "AV__MFCSA" and logs it
        ' under rule 74254.
        Dim sValue As String = String.Empty
        ' The condition is a constant and always true, so the body runs unconditionally.
        If 1 = 1 Then
            sValue = "AV__MFCSA"
            ' This is assignment, not concatenation, matching the NewString history action:
            ' whatever rc held is discarded.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(74254, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "AV__MFCSA")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case566_ r83793.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case566_R83793(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC566) As String
        ' Builds the case 566 part number for series 1 and 18. Each series gets its own prefix and
        ' a color code from a lookup table, and both end with "CSA".
        Dim sValue As String = String.Empty
        Dim tempValue As String = ""
        ' The prefixes replace rc rather than append to it. Series 18 starts "LV__" and series 1
        ' starts "TV__".
        If winProps.iSeriesID = 18 Then
            sValue = "LV__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(83788, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "LV__")
        End If
        If winProps.iSeriesID = 1 Then
            sValue = "TV__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(83789, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "TV__")
            oRule.SetMainProperties(83790, 0, 0, 566, 0, 0)
            ' Pointing oRule at lookup 387/451 before reading the answer ties the following
            ' evaluation and lookup to the exterior color code table.
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            tempValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, 1, "Base Color", "Exterior Aluminum Base Color"))
            ' The exterior aluminum answer is translated through lookup attribute "451" into a
            ' code, and the code is appended after "TV__".
            sValue = DataAccess.LookupAttribute(tempValue, "", "", "451")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(83790, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code")
        End If
        ' The main properties are set to 83791 for every call, but only series 18 reads the
        ' interior color here.
        oRule.SetMainProperties(83791, 0, 0, 566, 0, 0)
        If winProps.iSeriesID = 18 Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            ' Series 18 appends the interior aluminum code from table 452; series 1 appends the
            ' exterior code above. So each series gets exactly one color code.
            tempValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, 1, "Base Color", "Interior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(tempValue, "", "", "452")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(83791, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "Slider Aluminum Interior Color Code")
        End If
        ' The suffix is unconditional. Example: series 18 with an interior answer that looks up to
        ' code C gives "LV__CCSA"; series 1 with exterior code E gives "TV__ECSA".
        If 1 = 1 Then
            sValue = "CSA"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(83792, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "CSA")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case565.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case565(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Entry point for case 565. Setup and series routing are the same as case 566, but the
        ' helpers for this case build different strings.
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New WindowInfo_WNPC565(oWin)
        ' The conditions are complementary, so exactly one helper runs. Series 1 and 18 go to
        ' R83775; all others go to R83756.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = GetWindowPartIDValue_Case565_R83756(AssemblyID, PartID, rc, oRule, winProps)
        End If
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowPartIDValue_Case565_R83775(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case565_ r83756.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case565_R83756(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC565) As String
        ' Non-slider path for case 565. It builds "AV__", then the PVC base color code from lookup
        ' table 450, then "VCOA". Every step runs unconditionally.
        Dim sValue As String = String.Empty
        Dim tempValue As String = ""
        If 1 = 1 Then
            sValue = "AV__"
            ' The prefix replaces rc rather than appending to it, so the helper's result never
            ' depends on the incoming string.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(74255, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "AV__")
            ' The main and lookup properties are set before the base color answer is read, so that
            ' evaluation and the log entry refer to rule 74256 and table 450.
            oRule.SetMainProperties(74256, 0, 0, 565, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            tempValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            ' Example: if the base color answer looks up to code P, the final result is
            ' "AV__PVCOA".
            sValue = DataAccess.LookupAttribute(tempValue, "", "", "450")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(74256, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "Slider PVC Base Color Code")
            sValue = "VCOA"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(74257, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "VCOA")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case565_ r83775.
    ''' </summary>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <param name="rc">The rc.</param>
    ''' <param name="oRule">The o rule.</param>
    ''' <param name="winProps">The win props.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case565_R83775(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC565) As String
        ' Builds the case 565 part number for series 1 and 18. The assembly ID, not the series,
        ' decides the color code and the trailing letter.
        Dim sValue As String = String.Empty
        Dim tempValue As String = ""
        ' The series chooses the prefix, "TV__" for 1 and "LV__" for 18. Either one replaces rc.
        If winProps.iSeriesID = 1 Then
            sValue = "TV__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(83766, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "TV__")
        End If
        If winProps.iSeriesID = 18 Then
            sValue = "LV__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(83767, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "LV__")
        End If
        oRule.SetMainProperties(83770, 0, 0, 565, 0, 0)
        ' Assemblies 172 and 173 take the exterior aluminum color code from table 451.
        If AssemblyID = 172 OrElse AssemblyID = 173 Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            tempValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, 1, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(tempValue, "", "", "451")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(83770, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code")
        End If
        oRule.SetMainProperties(83771, 0, 0, 565, 0, 0)
        ' Assemblies 174 and 175 take the interior aluminum color code from table 452. The two
        ' assembly pairs don't overlap, so at most one color code is appended.
        If AssemblyID = 175 OrElse AssemblyID = 174 Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            tempValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.LibAnswer, winProps.QV4_BaseColor_InteriorAluminumBaseColorAnswer, 1, "Base Color", "Interior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(tempValue, "", "", "452")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(83771, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "Slider Aluminum Interior Color Code")
        End If
        ' "CPA-" is always appended after the color code, if any, and before the letter suffix.
        If 1 = 1 Then
            sValue = "CPA-"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(83772, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "CPA-")
        End If
        ' Assemblies 173 and 175 end in "F".
        If AssemblyID = 175 OrElse AssemblyID = 173 Then
            sValue = "F"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(83773, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "F")
        End If
        ' Assemblies 172 and 174 end in "M". Any other assembly ID gets no color code and no
        ' letter, e.g. "TV__CPA-".
        If AssemblyID = 172 OrElse AssemblyID = 174 Then
            sValue = "M"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(83774, rc, AssemblyID, , PartID, , BomHistoryActions.Concatenate, BomHistoryTargets.PartNumber, "M")
        End If
        ' Example: series 18, assembly 174, with the interior answer looking up to code C, gives
        ' "LV__CCPA-M". Series 1, assembly 173, with exterior code E, gives "TV__ECPA-F".
        Return rc
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case567.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case567(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Entry point for case 567. For grille products it returns the window's current answer to
        ' the "Parts" / "Part Number" question; for any other product type it returns an empty
        ' string.
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim tempValue As String = ""
        Dim winProps As New WindowInfo_WNPC567(oWin)
        ' The lookup attributes object is built from the source window and assembly ID. It is only
        ' read in the grille branch, but it is constructed on every call.
        Dim oLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If winProps.iPType = ProductTypes.Grille Then
            ' The part number is taken as is from the answer string, with no lookup table or
            ' suffixes. It is logged as a virtual-function rule that names the question group and
            ' question.
            tempValue = GetWindowQuestionCurrentStringValue(oLookupRoutineAttributes, "Parts", "Part Number")
            rc = tempValue
            AddHistoryLogEntryVirtualFunctionRule(74398, rc, AssemblyID, , PartID, , BomHistoryActions.NewString, BomHistoryTargets.PartNumber, "Get Question String Value (Window)", "Parts", "Part Number")
        End If
        ' A non-grille product type never assigns rc, so the empty string set at the start is
        ' returned.
        Return rc
    End Function

#End Region 'Part ID Functions to Replace in Base Script

End Class
