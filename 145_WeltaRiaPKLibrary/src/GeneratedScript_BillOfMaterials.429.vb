' Assembles bill-of-materials part ID strings for windows by joining short code fragments, each
' chosen by a rule that tests answers held on a per-case window property object. The two main
' builders, for cases 449 and 450, bind a BOMRule to the window, its parent wrapping and its
' grille app. Each then seeds the ID with "BV__" and appends a color fragment, a fixed marker and
' series-dependent suffixes in a fixed order. Every appended fragment is paired with a history log
' entry carrying the rule number and the ID as it stands after the append. Helpers receive the
' partial ID by value and return the extended string, so callers must assign the result back, and
' the order of calls fixes the order of fragments in the final ID.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Part ID GetPartIDValue Methods"

    ''' <summary>
    ''' Appends "-2" to the partial ID rc when the exterior aluminum base color answer is one of
    ''' three listed colors; otherwise it returns rc unchanged. Because rc is passed ByVal, the
    ''' change reaches the caller only through the return value. Only the case 447 property object
    ''' is read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case447_R89753(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC447) As String
        Dim strValue As String = String.Empty

        ' Rule 89752 and case 447 are set on the shared oRule before its variables are evaluated,
        ' and the same rule number tags the history entry below.
        oRule.SetMainProperties(89752, 0, 0, 447, 0, 0)
        ' OrElse stops at the first match, so the answer is evaluated once for Black and up to
        ' three times for other colors, each time through a fresh RuleVariable built from the same
        ' answer. Example: "White (K-1285)" fails the first two tests and matches the third.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" _
            Then
            strValue = "-2"
            rc = rc & strValue
            ' The history entry records rc after the append, for example an ID ending in "-2",
            ' while the bare fragment goes in the last argument.
            AddHistoryLogEntryStandardValueRule(89752, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-2")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds the case 449 part ID in this order: "BV__", one color fragment, "EMH", then "-2" for
    ''' series 24 with a listed base color, then "-23" for series 21 to 24 with a call height of 81.
    ''' The color fragment is the lookup result when paint is not "Exterior", and otherwise one of
    ''' VW, WH, BR, BK or SL. Example: paint "Exterior", exterior color "A-23 gentek black", series
    ''' 24, base color "White (K-1285)" and call height 81 give "BV__" + "BK" + "EMH" + "-2" + "-23"
    ''' = "BV__BKEMH-2-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case449(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrappingC As MIREVELWrapping = Nothing
        Dim oGA As AGrilleApp = Nothing
        Dim rc As String = String.Empty

        ' The wrapping and grille app are read once from the window and handed to oRule. That
        ' oRule is then reused by every rule in this method and by the helpers called at the end.
        oWrappingC = oWindow.ParentWrapping
        oGA = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrappingC
        oRule.GrilleApp = oGA

        Dim strT As String = String.Empty
        Dim strValue As String = ""
        Dim bRet As Boolean
        ' winProps is built once from the window and supplies every answer the rules below test;
        ' the same instance is passed to the helpers.
        Dim winProps As New WindowInfo_WNPC449(oWindow)

        ' *** Rule Condition(s) ***
        bRet = True
        ' bRet is forced True, so this branch runs unconditionally. rc is assigned "BV__" rather
        ' than appended to, which makes it the prefix of every ID this method returns.
        If bRet Then
            strT = "BV__"
            rc = strT
            ' This first entry uses the Initialize action rather than Add, marking the start of
            ' the ID, and it runs before any SetMainProperties call on oRule.
            AddHistoryLogEntryStandardValueRule(68575, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Initialize, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BV__")
        End If

        oRule.SetMainProperties(87322, 0, 0, 449, 0, 0)
        ' Any paint answer other than "Exterior" takes the lookup path. All of the exterior-color
        ' rules below require "Exterior", so exactly one color source applies per window.
        bRet = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) <> "Exterior"
        If bRet Then
            ' Lookup table 413 with attribute 501 is registered on oRule before the base color is
            ' read. The RuleVariable here also carries RuleSections.FL, unlike every other read in
            ' this file.
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            strValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.FL, "Base Color", "Exterior Aluminum Base Color"))
            ' The base color answer is the key into attribute "501", and whatever LookupAttribute
            ' returns is appended without any check.
            strT = DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "501")
            rc &= strT
            ' The lookup-table variant of the history call receives the table name in place of the
            ' fragment.
            AddHistoryLogEntryLookupTableRule(87322, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "Slider Wide Sash Aluminum Color Codes")
        End If

        ' *** If the Outside Finish is 'Exterior', add the 'VW' option if the color is not Brown, Black or Grey
        oRule.SetMainProperties(89768, 0, 0, 449, 0, 0)
        ' Series 24 is excluded here and handled by the WH rule below with the same color tests,
        ' so an "Exterior" window outside the three named colors gets exactly one of VW or WH.
        ' AndAlso stops at the first false test, so the remaining color reads are skipped once one
        ' fails.
        bRet = (winProps.iSeriesID <> 24 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        If bRet Then
            strT = "VW"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(89768, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "VW")
        End If

        ' *** If the Outside Finish is 'Exterior', add the 'WH' option if the color is not Brown, Black or Grey
        oRule.SetMainProperties(89769, 0, 0, 449, 0, 0)
        ' Same as the VW rule with the series test inverted. Example: series 24, paint "Exterior"
        ' and an exterior color other than the three named ones append "WH".
        bRet = (winProps.iSeriesID = 24 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        If bRet Then
            strT = "WH"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(89769, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "WH")
        End If

        oRule.SetMainProperties(87325, 0, 0, 449, 0, 0)
        ' BR, BK and SL each need one specific exterior color, so at most one of them fires. None
        ' of them can fire together with VW or WH, whose conditions exclude those same colors.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            strT = "BR"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87325, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BR")
        End If

        'if outside finish is 'exterior' and color code is 'A-23 gentek black'
        oRule.SetMainProperties(87326, 0, 0, 449, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            strT = "BK"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87326, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BK")
        End If

        'if outside finish is 'exterior' and color code is 'A-33 gentek slate'
        oRule.SetMainProperties(87327, 0, 0, 449, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
            strT = "SL"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87327, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SL")
        End If

        ' Forced True: "EMH" follows the color fragment in every case 449 ID, so the series
        ' suffixes below come after it.
        bRet = True  ' *** Action Condition(s) ***
        If bRet Then
            strT = "EMH"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(68583, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "EMH")
        End If

        ' Only series 24 can receive "-2". The helper returns the extended ID, which must be
        ' assigned back to rc.
        If winProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case449_R89759(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' *** If it is a slider
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ' Series 21 to 24 may also get "-23". For series 24 this runs after the "-2" check, so
            ' both suffixes can appear together, in the order "-2-23".
            rc = GetWindowPartIDValue_Case449_R89761(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Same base-color test as the case 447 helper, but against the case 449 property object. It
    ''' appends "-2" when the base color is exactly "Black (K-90421)", "Commercial Brown (K-7390)"
    ''' or "White (K-1285)", and the caller reaches it only for series 24.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case449_R89759(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC449) As String
        Dim strValue As String = String.Empty

        ' Rule 89758 is set on the shared oRule, replacing the rule last set by the caller, before
        ' the base color is evaluated.
        oRule.SetMainProperties(89758, 0, 0, 449, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" _
            Then
            strValue = "-2"
            rc = rc & strValue
            AddHistoryLogEntryStandardValueRule(89758, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-2")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-23" when the call height equals 81. The height is read straight from winProps, so
    ''' no rule variable is evaluated and oRule is neither configured nor used, though it is passed
    ''' in; the history entry still records rule 89760.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case449_R89761(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC449) As String
        Dim strValue As String = String.Empty

        'if call height is a '81'
        If winProps.DV6_CallHeightValue = 81 Then
            ' Example: a call height of 81 turns "BV__VWEMH" into "BV__VWEMH-23", while 80 or 82
            ' leaves it unchanged.
            strValue = "-23"
            rc = rc & strValue
            AddHistoryLogEntryStandardValueRule(89760, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-23")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Builds the case 450 part ID on the same pattern as case 449, with "IMH" in place of "EMH"
    ''' and different suffix rules: only series 24 gets a suffix, and it gets either "-2" or "-23",
    ''' never both. Example: paint "Exterior", exterior color "A-19 gentek commercial brown", series
    ''' 24, base color "Black (K-90421)" and call height 81 give "BV__BRIMH-2". With any base color
    ''' outside the three listed, the same inputs give "BV__BRIMH-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case450(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrappingC As MIREVELWrapping = Nothing
        Dim oGA As AGrilleApp = Nothing
        Dim rc As String = String.Empty

        oWrappingC = oWindow.ParentWrapping
        oGA = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrappingC
        oRule.GrilleApp = oGA

        Dim strT As String = String.Empty
        Dim strValue As String = ""
        Dim bRet As Boolean
        ' The case 450 property object is a different type from the case 449 one, which is why the
        ' suffix helpers below are specific to this case.
        Dim winProps As New WindowInfo_WNPC450(oWindow)

        ' *** Rule Condition(s) ***
        bRet = True
        ' Forced True: rc is assigned "BV__" with the Initialize action, starting every case 450
        ' ID.
        If bRet Then
            strT = "BV__"
            rc = strT
            AddHistoryLogEntryStandardValueRule(68577, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Initialize, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BV__")
        End If

        oRule.SetMainProperties(87329, 0, 0, 450, 0, 0)
        ' Paint other than "Exterior" reads the lookup table exactly as in case 449, but under
        ' rule 87329; the table and attribute "501" are shared with that case.
        bRet = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) <> "Exterior"
        If bRet Then
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            strValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.FL, "Base Color", "Exterior Aluminum Base Color"))
            strT = DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "501")
            rc &= strT
            AddHistoryLogEntryLookupTableRule(87329, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "Slider Wide Sash Aluminum Color Codes")
        End If

        ' *** If the Outside Finish is 'Exterior', add the 'VW' option if the color is not Brown, Black or Grey
        oRule.SetMainProperties(89766, 0, 0, 450, 0, 0)
        ' As in case 449, series 24 is routed to WH below and every other series to VW. Either one
        ' needs paint "Exterior" and an exterior color that is none of the three named ones.
        bRet = (winProps.iSeriesID <> 24 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        If bRet Then
            strT = "VW"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(89766, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "VW")
        End If

        ' *** If the Outside Finish is 'Exterior', add the 'WH' option if the color is not Brown, Black or Grey
        oRule.SetMainProperties(89764, 0, 0, 450, 0, 0)
        ' Rule 89764 runs after rule 89766, so the fragment order follows the code, not the rule
        ' numbers.
        bRet = (winProps.iSeriesID = 24 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        If bRet Then
            strT = "WH"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(89764, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "WH")
        End If

        ' The brown, black and slate rules match their case 449 counterparts. For an "Exterior"
        ' window, exactly one fragment results from these five color rules.
        oRule.SetMainProperties(87331, 0, 0, 450, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            strT = "BR"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87331, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BR")
        End If

        'if outside finish is 'exterior' and color code is 'A-23 gentek black'
        oRule.SetMainProperties(87332, 0, 0, 450, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            strT = "BK"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87332, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BK")
        End If

        'if outside finish is 'exterior' and color code is 'A-33 gentek slate'
        oRule.SetMainProperties(87333, 0, 0, 450, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Dimension, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Dimension, winProps.QV5_ColorFinish_ExteriorColorAnswer, , "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
            strT = "SL"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(87333, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SL")
        End If

        ' Forced True: "IMH" is appended after the color fragment in every case 450 ID.
        bRet = True  ' *** Action Condition(s) ***
        If bRet Then
            strT = "IMH"
            rc = rc & strT
            AddHistoryLogEntryStandardValueRule(68584, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "IMH")
        End If

        ' In case 450 only series 24 gets a suffix. The two helpers test the base color in
        ' complementary ways, so at most one of "-2" and "-23" is appended, and "-2" takes
        ' precedence whenever the base color is one of the three listed.
        If winProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case450_R89787(AssemblyID, PartID, rc, oRule, winProps)
            rc = GetWindowPartIDValue_Case450_R89789(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-2" for the three listed base colors under rule 89786. Its result feeds the
    ''' call-height check that follows, which then declines to add "-23" for those same colors.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case450_R89787(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC450) As String
        Dim strValue As String = String.Empty

        oRule.SetMainProperties(89786, 0, 0, 450, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" _
            Then
            strValue = "-2"
            rc = rc & strValue
            AddHistoryLogEntryStandardValueRule(89786, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-2")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-23" only when the call height is 81 and the base color is none of the three colors
    ''' that earn "-2" in the previous helper. Example: height 81 with "White (K-1285)" leaves rc
    ''' unchanged, height 81 with another base color appends "-23", and height 80 never appends it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case450_R89789(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC450) As String
        Dim strValue As String = String.Empty

        ' Rule 89788 is set before the condition so it is current when the base color is
        ' evaluated. The height test comes first, so for any height other than 81 the base color
        ' is not read at all.
        oRule.SetMainProperties(89788, 0, 0, 450, 0, 0)
        'if call height is a '81' and the color code is not black, brown, or white
        If winProps.DV6_CallHeightValue = 81 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Dimension, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)" Then
            ' The history entry records the ID including the new suffix, for example
            ' "BV__WHIMH-23" for an "Exterior" series 24 window in an unlisted exterior color.
            strValue = "-23"
            rc = rc & strValue
            AddHistoryLogEntryStandardValueRule(89788, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-23")
        End If

        Return rc
    End Function


#End Region

End Class
