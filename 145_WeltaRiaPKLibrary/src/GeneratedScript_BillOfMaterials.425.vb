' Builds bill-of-materials part ID strings for several window part cases by starting from a base
' code, then replacing or appending segments as product type, series and option-answer rules
' match. Each case method either builds a BOMRule bound to the window, wrapping and grille app, or
' receives one from its caller, and reads answers through CSRuleVariableValue. Every change to the
' result is recorded with a history entry whose action, SetValue or AppendValue, tells whether the
' string was replaced or extended. Case 467 is split across three methods: the main one sets a
' prefix and a color code, then passes the accumulated string to one of two helpers chosen by a
' custom condition and returns what that helper returns. Custom conditions are stored on the
' window info object beside paired not-set flags, so later checks reuse the first evaluation.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Computes the case 467 part ID as prefix, then the table 450 base color code, then the
    ''' segment appended by one helper. The first rule always replaces the incoming rc, so the text
    ''' passed in never reaches the result. For example, a 172 lap jalousie door gives "SV__", then
    ''' the color code, then "VPS" or "VMS" plus a finish letter, depending on the two custom
    ''' conditions.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68975(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim LookupVal As String = ""
        Dim conditionMet As Boolean

        conditionMet = True
        If conditionMet Then
            ' Unconditional default prefix. The history entry uses SetValue because rc is replaced
            ' here, not extended.
            rc = "RV__"
            AddHistoryLogEntryStandardValueRule(68974, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RV__")
        End If

        ' The main properties are set to the rule number before that rule's variables are read,
        ' and the same number is then passed to its history entry. Every later rule in these
        ' methods follows this pattern.
        oRule.SetMainProperties(68973, 0, 0, 467, 0, 0)
        ' The alternatives below form one OR chain. Each runs only while conditionMet is still
        ' False, so the first match skips all later checks and their variable reads. Any match
        ' switches the prefix from "RV__" to "SV__".
        conditionMet = (AssemblyID = 131 AndAlso winProps.iBasePType = ProductTypes.PatioDoor AndAlso winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If Not conditionMet Then conditionMet = (AssemblyID = 131 AndAlso winProps.iBasePType = ProductTypes.PatioDoor AndAlso winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If Not conditionMet Then
            ' For assembly 131 three-lite awnings the test is negative: it matches when the panel
            ' answer is neither center-operating value. The check is split in two, so the second
            ' read happens only when the first part held.
            conditionMet = (AssemblyID = 131 AndAlso winProps.iBasePType = ProductTypes.ThreeLiteAwning AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right")
            If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left")
        End If
        ' For assembly 130 three-lite awnings, a match needs one of the listed answers: right
        ' operating 3LITE here, or either center panel value in the next two alternatives. This is
        ' the reverse of the assembly 131 rule above.
        If Not conditionMet Then conditionMet = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.ThreeLiteAwning AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
        ' Lap jalousie doors on assembly 172 match without reading any option answer.
        If Not conditionMet Then conditionMet = (AssemblyID = 172 AndAlso winProps.iBasePType = ProductTypes.LapJalousieDoor)
        If Not conditionMet Then conditionMet = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.ThreeLiteAwning AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        If Not conditionMet Then conditionMet = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.ThreeLiteAwning AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Options, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        If Not conditionMet Then
            ' Series 5 and series 21 patio doors match only when the AcI1038CRen custom condition
            ' is False. That condition is never evaluated for other product types or series.
            conditionMet = (winProps.iBasePType = ProductTypes.PatioDoor AndAlso winProps.iSeriesID = 5)
            If conditionMet Then
                ' In a single-line If, every colon-joined statement belongs to the If. So
                ' CustomCondition runs, and the not-set flag is cleared, only while the flag is
                ' still set; the series 21 branch below then reuses the stored result.
                If winProps.CFNotSet_AcI1038CRen Then winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI1038CRen = False
                conditionMet = Not winProps.CF_AcI1038CRen
            End If
        End If
        If Not conditionMet Then
            conditionMet = (winProps.iBasePType = ProductTypes.PatioDoor AndAlso winProps.iSeriesID = 21)
            If conditionMet Then
                If winProps.CFNotSet_AcI1038CRen Then winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI1038CRen = False
                conditionMet = Not winProps.CF_AcI1038CRen
            End If
        End If
        ' Example: a 131 patio door in series 4 with any panel answer other than the right
        ' operating one fails the first alternative and keeps "RV__", unless a later alternative
        ' matches.
        If conditionMet Then
            rc = "SV__"
            AddHistoryLogEntryStandardValueRule(68973, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "SV__")
        End If

        oRule.SetMainProperties(68976, 0, 0, 467, 0, 0)
        conditionMet = True
        If conditionMet Then
            ' The base color answer is used as the key, and whatever table 450 returns is appended
            ' to the prefix, so an empty lookup result leaves rc unchanged.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            LookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Colors, "Base Color", "Base Color"))
            rc &= DataAccess.LookupAttribute(LookupVal, String.Empty, String.Empty, "450")
            AddHistoryLogEntryLookupTableRule(68976, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        ' The cached flag decides which helper appends the rest: False sends rc to the R68981
        ' helper, True to R68979. The first check clears the not-set flag, so the second check
        ' reads the stored value, and exactly one helper runs.
        If winProps.CFNotSet_AcI820Cms Then winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI820Cms = False
        If Not winProps.CF_AcI820Cms Then
            ' The helper receives the accumulated rc and returns the extended string, which
            ' replaces rc.
            rc = GetWindowPartIDValue_Case467_R68981(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        If winProps.CFNotSet_AcI820Cms Then winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI820Cms = False
        If winProps.CF_AcI820Cms Then
            rc = GetWindowPartIDValue_Case467_R68979(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        Return rc

    End Function

    ''' <summary>
    ''' Appends "VPS" and then one finish letter to the string built by the case 467 method. The
    ''' letter is "S" when StockPartSartsWith285|R is False and "F" when it is True, giving for
    ''' example "SV__", the color code, "VPS" and "F".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68981(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim conditionMet As Boolean

        conditionMet = True
        If conditionMet Then
            ' Appended unconditionally, so every result of this helper carries "VPS" before the
            ' finish letter.
            rc &= "VPS"
            AddHistoryLogEntryStandardValueRule(68980, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VPS")
        End If

        ' The condition is evaluated at most once here through the not-set flag. The two opposite
        ' tests below therefore share one result, and exactly one letter is appended.
        If winProps.CFNotSet_StockPartSartsWith285R Then winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_StockPartSartsWith285R = False
        If Not winProps.CF_StockPartSartsWith285R Then
            rc &= "S"
            AddHistoryLogEntryStandardValueRule(68992, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "S")
        End If
        If winProps.CFNotSet_StockPartSartsWith285R Then winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_StockPartSartsWith285R = False
        If winProps.CF_StockPartSartsWith285R Then
            rc &= "F"
            AddHistoryLogEntryStandardValueRule(68996, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "F")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Has the same structure as the R68981 helper, but appends "VMS" instead of "VPS" and "R"
    ''' instead of "F" when the StockPartSartsWith285|R condition holds. Its history entries use
    ''' their own rule numbers.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68979(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim conditionMet As Boolean

        conditionMet = True
        If conditionMet Then
            rc &= "VMS"
            AddHistoryLogEntryStandardValueRule(68977, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VMS")
        End If

        ' If the not-set flag is already cleared, the stored result is used without calling
        ' CustomCondition, and the "S" and "R" branches stay mutually exclusive.
        If winProps.CFNotSet_StockPartSartsWith285R Then winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_StockPartSartsWith285R = False
        If Not winProps.CF_StockPartSartsWith285R Then
            rc &= "S"
            AddHistoryLogEntryStandardValueRule(68995, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "S")
        End If
        If winProps.CFNotSet_StockPartSartsWith285R Then winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_StockPartSartsWith285R = False
        If winProps.CF_StockPartSartsWith285R Then
            rc &= "R"
            AddHistoryLogEntryStandardValueRule(68991, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "R")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Returns a single setting-block part ID: "S1/8SETBLK" by default, replaced by "B1/8SETBLK-2"
    ''' for series 2, 19, 23 or 24. Both rules use SetValue, so the later one overwrites the default
    ''' instead of appending to it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case468(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim objWindow As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleApp As AGrilleApp = Nothing

        objWrapping = objWindow.ParentWrapping
        objGrilleApp = objWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = objWindow
        oRule.Wrapping = objWrapping
        oRule.GrilleApp = objGrilleApp

        Dim rc As String = String.Empty
        Dim LookupVal As String = String.Empty
        Dim conditionMet As Boolean
        Dim winProps As New WindowInfo_WNPC468(objWindow)

        conditionMet = True
        If conditionMet Then
            ' LookupVal holds the literal only so it can be copied into rc; the history entry
            ' receives the same literal directly.
            LookupVal = "S1/8SETBLK"
            rc = LookupVal
            AddHistoryLogEntryStandardValueRule(68892, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "S1/8SETBLK")
        End If
        ' An OR chain over series IDs. For example, series 23 fails the first two tests, matches
        ' the third, and skips the fourth; series 3 fails all four and keeps the default.
        conditionMet = (winProps.iSeriesID = 2)
        If Not conditionMet Then conditionMet = (winProps.iSeriesID = 19)
        If Not conditionMet Then conditionMet = (winProps.iSeriesID = 23)
        If Not conditionMet Then conditionMet = (winProps.iSeriesID = 24)
        If conditionMet Then
            LookupVal = "B1/8SETBLK-2"
            rc = LookupVal
            AddHistoryLogEntryStandardValueRule(89028, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "B1/8SETBLK-2")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Always returns the constant "A---WFSDS-STEEL" and logs it as a SetValue; no series or option
    ''' answers are read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case469(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim objWindow As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleApp As AGrilleApp = Nothing

        objWrapping = objWindow.ParentWrapping
        objGrilleApp = objWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = objWindow
        oRule.Wrapping = objWrapping
        oRule.GrilleApp = objGrilleApp

        Dim rc As String = String.Empty
        Dim LookupVal As String = String.Empty
        Dim conditionMet As Boolean

        conditionMet = True
        If conditionMet Then
            LookupVal = "A---WFSDS-STEEL"
            rc = LookupVal
            AddHistoryLogEntryStandardValueRule(90221, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "A---WFSDS-STEEL")
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Builds the case 453 part ID as "BV__", then a color segment, then "VTHMO", then "-2" for
    ''' series 24. When the Paint answer is not "Exterior", the color segment comes from lookup
    ''' table 501. Otherwise exactly one two-letter code is chosen from the series and the exterior
    ''' color.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case453(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim objWindow As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleApp As AGrilleApp = Nothing

        objWrapping = objWindow.ParentWrapping
        objGrilleApp = objWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = objWindow
        oRule.Wrapping = objWrapping
        oRule.GrilleApp = objGrilleApp

        Dim rc As String = String.Empty
        Dim LookupVal As String = ""
        Dim conditionMet As Boolean
        Dim winProps As New WindowInfo_WNPC453(objWindow)

        conditionMet = True
        If conditionMet Then
            ' The prefix replaces the empty starting value; every later rule in this method only
            ' appends.
            rc = "BV__"
            AddHistoryLogEntryStandardValueRule(68633, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "BV__")
        End If

        oRule.SetMainProperties(87340, 0, 0, 453, 0, 0)
        ' For non-exterior paint, the exterior aluminum base color answer is looked up in table
        ' 501 and the result appended. None of the fixed color rules below can match in this case,
        ' because each requires Paint to equal "Exterior".
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) <> "Exterior")
        If conditionMet Then
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            LookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Colors, "Base Color", "Exterior Aluminum Base Color"))
            rc &= DataAccess.LookupAttribute(LookupVal, String.Empty, String.Empty, "501")
            AddHistoryLogEntryLookupTableRule(87340, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider Wide Sash Aluminum Color Codes")
        End If

        oRule.SetMainProperties(89780, 0, 0, 453, 0, 0)
        ' VW and WH are the fallbacks for exterior paint with any color other than the three
        ' listed. The series 24 test splits them: series 24 gets "WH" and every other series gets
        ' "VW".
        conditionMet = (winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) = "Exterior")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate")
        If conditionMet Then
            LookupVal = "VW"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(89780, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VW")
        End If

        oRule.SetMainProperties(89781, 0, 0, 453, 0, 0)
        ' Mirrors the previous rule with the series test inverted, so for exterior paint at most
        ' one of the VW and WH rules can append.
        conditionMet = (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) = "Exterior")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate")
        If conditionMet Then
            LookupVal = "WH"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(89781, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "WH")
        End If

        oRule.SetMainProperties(87343, 0, 0, 453, 0, 0)
        ' Each of the three named colors maps to its own code regardless of series, and it is
        ' excluded from both fallback rules above, so exterior paint yields exactly one color
        ' code.
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) = "Exterior")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        If conditionMet Then
            LookupVal = "BR"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(87343, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(87344, 0, 0, 453, 0, 0)
        ' Example: series 24, exterior paint and "A-23 gentek black" fail the VW, WH and BR rules
        ' and match here. The later rules add "VTHMO" and "-2", so the method returns
        ' "BV__BKVTHMO-2".
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) = "Exterior")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
        If conditionMet Then
            LookupVal = "BK"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(87344, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "BK")
        End If

        oRule.SetMainProperties(87345, 0, 0, 453, 0, 0)
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Options, "Color / Finish", "Paint")) = "Exterior")
        If conditionMet Then conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Options, "Color / Finish", "Exterior Color")) = "A-33 gentek slate")
        If conditionMet Then
            LookupVal = "SL"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(87345, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "SL")
        End If

        'Add VTHMO to the Part ID.
        conditionMet = True
        If conditionMet Then
            LookupVal = "VTHMO"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(68635, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "VTHMO")
        End If

        'Add -2 to the Part ID.
        conditionMet = (winProps.iSeriesID = 24)
        ' "-2" comes last, after VTHMO. For example, series 3 with exterior paint and an unlisted
        ' color gives "BV__VWVTHMO", while series 24 with the same answers gives "BV__WHVTHMO-2".
        If conditionMet Then
            LookupVal = "-2"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(89066, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "-2")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Builds "BH__", then a sill finish code, then "BTH". Each finish rule compares the Sill
    ''' Finish answer with one exact literal, so "Champagne Anodized" gives "BH__CABTH", and an
    ''' answer matching neither literal gives "BH__BTH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case457(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim objWindow As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleApp As AGrilleApp = Nothing

        objWrapping = objWindow.ParentWrapping
        objGrilleApp = objWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = objWindow
        oRule.Wrapping = objWrapping
        oRule.GrilleApp = objGrilleApp

        Dim rc As String = String.Empty
        Dim LookupVal As String = String.Empty
        Dim conditionMet As Boolean
        Dim winProps As New WindowInfo_WNPC457(objWindow)

        conditionMet = True
        If conditionMet Then
            LookupVal = "BH__"
            rc = LookupVal
            AddHistoryLogEntryStandardValueRule(68636, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "BH__")
        End If

        oRule.SetMainProperties(68637, 0, 0, 457, 0, 0)
        ' "AP" is appended only when the answer equals this literal exactly as written.
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Options, "Frame", "Sill Finish")) = "Clear Annodized")
        If conditionMet Then
            LookupVal = "AP"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(68637, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "AP")
        End If

        oRule.SetMainProperties(69856, 0, 0, 457, 0, 0)
        ' Checked independently of the previous rule rather than as an alternative to it. Both
        ' rules compare the same answer, so a single value can match only one literal.
        conditionMet = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Options, "Frame", "Sill Finish")) = "Champagne Anodized")
        If conditionMet Then
            LookupVal = "CA"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(69856, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "CA")
        End If

        'Add BTH to the Part ID.
        conditionMet = True
        If conditionMet Then
            ' Appended unconditionally after any finish code, so every case 457 result ends with
            ' "BTH".
            LookupVal = "BTH"
            rc &= LookupVal
            AddHistoryLogEntryStandardValueRule(68638, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "BTH")
        End If

        Return rc

    End Function

End Class
