
' Builds a part-number string for window case 286 by appending segments, one rule at a time, to
' the incoming rc and returning it. For each rule, the code sets oRule's main properties and
' evaluates custom conditions that are cached on winProps as a CF_ value plus a CFNotSet_ flag.
' When a rule applies, it appends a lookup-table result, a literal code or a CustomBOMValue
' result, then logs a history entry with the whole string built so far. R83860 dispatches to
' R83862 for left sliders and to R83867 for right sliders. Segment order is fixed by call order,
' so reordering rules changes the resulting part number.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends series-specific color segments, a series-specific literal and the GETCURRENTAINST750
    ''' value to rc. Series 1 uses lookup tables 451 and 452 plus "PS". Series 18 uses tables 487
    ''' and 453 plus "PPS". Any other series gets only the custom value. Example: series 1 with both
    ''' row conditions true gives rc &amp; ext451 &amp; int452 &amp; "PS" &amp; custom.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83846(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strLookupFrom As String
        ' Holds whichever segment is being appended at the moment, including interior lookups,
        ' literals and custom values, not only the exterior color code.
        Dim s_ExteriorAluminumBaseColorCodeLookup As String = String.Empty
        strLookupFrom = ""

        ' The same first number is passed to AddHistoryLogEntryLookupTableRule below. This ties
        ' the logged entry to the rule context that CSRuleVariableValue receives through oRule.
        oRule.SetMainProperties(83845, 0, 0, 286, 0, 0)
        ' The exterior-row condition is evaluated only for series 1 here. After the first
        ' evaluation the CFNotSet flag is cleared, so later rules in any of these methods reuse
        ' the cached CF value instead of calling CustomCondition again.
        If winProps.iSeriesID = 1 Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
        End If
        ' Series is checked first with AndAlso, so the cached flag is read only in the branch
        ' where it was just ensured to be computed.
        If (winProps.iSeriesID = 1 AndAlso winProps.CF_DoesAssemblyNameContainExteriorRow) Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            ' Reads the exterior aluminum base color answer through oRule, and that value becomes
            ' the key for the attribute lookup.
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV14_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            ' The last argument selects lookup table 451, matching the second SetLookupProperties
            ' argument. The result is appended to rc as returned.
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "451")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            ' Logs rc after the append, so the history shows the cumulative part number at this
            ' step rather than the single segment.
            Me.AddHistoryLogEntryLookupTableRule(83845, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Exterior Color Code")
        End If
        ' Second exterior rule, for series 18. If series 1 already ran the condition above, the
        ' series differs, so at most one of the two exterior rules appends for a given winProps.
        oRule.SetMainProperties(84049, 0, 0, 286, 0, 0)
        If winProps.iSeriesID = 18 Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
        End If
        ' Series 18 uses the simplified table 487 instead of 451, with different
        ' SetLookupProperties values.
        If winProps.iSeriesID = 18 AndAlso winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV14_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "487")
            rc = rc & s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(84049, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Exterior Color Code Simplified")
        End If
        ' Interior-row rules mirror the exterior pair: series 1 uses table 452 and series 18 uses
        ' table 453. They come after the exterior rules so the interior code follows the exterior
        ' code in rc.
        oRule.SetMainProperties(83847, 0, 0, 286, 0, 0)
        If winProps.iSeriesID = 1 Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
        End If
        ' Only series 1 reads the interior condition here. The cache flag is separate from the
        ' exterior one, so each condition is computed independently.
        If (winProps.iSeriesID = 1 AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow) Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "452")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83847, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Interior Color Code")
        End If
        ' Series 18 interior rule. Its condition evaluation is skipped if the series-1 branch
        ' already cleared the flag, but the series values are mutually exclusive.
        oRule.SetMainProperties(84050, 0, 0, 286, 0, 0)
        If winProps.iSeriesID = 18 Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
        End If
        ' Uses SetLookupProperties(389, 453), the same interior table pair that R83851 and R83867
        ' use.
        If winProps.iSeriesID = 18 AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.[String], winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "453")
            rc = rc & s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(84050, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Interior Color Code Simplified")
        End If



        ' Literal segment chosen by series. 1 appends "PS" and 18 appends "PPS". Any other series
        ' appends nothing here.
        If winProps.iSeriesID = 1 Then
            s_ExteriorAluminumBaseColorCodeLookup = "PS"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83848, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "PS")
        End If
        ' Series 18 gets "PPS". These literals are logged through the standard-value history call,
        ' not the lookup-table one.
        If winProps.iSeriesID = 18 Then
            s_ExteriorAluminumBaseColorCodeLookup = "PPS"

            rc = rc & s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(84048, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "PPS")
        End If
        ' This block always runs, so every call ends with the GETCURRENTAINST750 custom value
        ' appended after any color and series segments.
        If True Then
            s_ExteriorAluminumBaseColorCodeLookup = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryCustomFunctionRule(83849, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "GETCURRENTAINST750")
        End If
        ' rc was received ByVal, so the caller sees the appended string only through this return
        ' value and must assign it.
        Return rc
    End Function
    ''' <summary>
    ''' Builds a segment sequence: exterior and interior lookups from tables 487 and 453 with no
    ''' series gate, then "#MS" and the custom value, then "EX", "IN" and screen-side letters.
    ''' Example: series 18 with both rows true and screen side "Right" gives rc &amp; ext487 &amp;
    ''' int453 &amp; "#MS" &amp; custom &amp; "EX" &amp; "R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83851(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strLookupFrom As String
        Dim s_ExteriorAluminumBaseColorCodeLookup As String = String.Empty
        strLookupFrom = ""

        oRule.SetMainProperties(83850, 0, 0, 286, 0, 0)
        ' Unlike R83846, the exterior condition is evaluated regardless of series, so every series
        ' can get the exterior lookup.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' Appends the simplified exterior code from table 487 for any series when the exterior-row
        ' condition holds.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV14_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "487")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83850, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Exterior Color Code Simplified")
        End If
        oRule.SetMainProperties(83852, 0, 0, 286, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        ' Interior lookup, also independent of series, always using table 453.
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "453")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83852, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Interior Color Code Simplified")
        End If
        ' Always runs: "#MS" and the GETCURRENTAINST750 value are appended between the color
        ' lookups and the "EX"/"IN" markers, and each gets its own history entry.
        If True Then
            s_ExteriorAluminumBaseColorCodeLookup = "#MS"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83853, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "#MS")
            s_ExteriorAluminumBaseColorCodeLookup = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryCustomFunctionRule(83854, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "GETCURRENTAINST750")
        End If
        ' The exterior flag was already resolved at the first rule, so this check reads the cached
        ' result rather than calling CustomCondition again.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' "EX" is appended when the exterior row condition holds or for series 18 even without it.
        ' Example: series 18 with the exterior condition false still gets "EX" but no table-487
        ' segment.
        If winProps.CF_DoesAssemblyNameContainExteriorRow OrElse winProps.iSeriesID = 18 Then
            s_ExteriorAluminumBaseColorCodeLookup = "EX"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83855, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "EX")
        End If
        ' "IN" is limited to series 1, even though the interior lookup above applied to all
        ' series. Series 18 with an interior row gets the table-453 code but no "IN".
        If winProps.iSeriesID = 1 Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
        End If
        If winProps.iSeriesID = 1 AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow Then
            s_ExteriorAluminumBaseColorCodeLookup = "IN"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83856, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "IN")
        End If
        oRule.SetMainProperties(83983, 0, 0, 286, 0, 0)
        ' OrElse stops at the first answer equal to "Left", so later screen answers are not read
        ' once one matches. Any of the three screen questions answering "Left" appends "L".
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.[String], winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.[String], winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Screen, "Screen", "Luma Panel Setup")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.[String], winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Screen, "Screen", "2Plus2 Panel Setup")) = "Left" Then
            s_ExteriorAluminumBaseColorCodeLookup = "L"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83983, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "L")
        End If
        oRule.SetMainProperties(83984, 0, 0, 286, 0, 0)
        ' This check is independent of the "Left" check. If one answer is "Left" and another is
        ' "Right", both letters are appended, giving "LR", for example screen side "Left" and luma
        ' panel setup "Right".
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.[String], winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.[String], winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Screen, "Screen", "Luma Panel Setup")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.[String], winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.Screen, "Screen", "2Plus2 Panel Setup")) = "Right" Then
            s_ExteriorAluminumBaseColorCodeLookup = "R"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83984, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "R")
        End If
        ' The returned string includes every segment appended above, in rule order.
        Return rc
    End Function
    ''' <summary>
    ''' Dispatches by slider side: the left branch calls R83862 and the right branch calls R83867.
    ''' Both can run, and then the left segments come before the right segments because rc is
    ''' threaded through both calls.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83860(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
            winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
        End If
        ' Assemblies 173 and 175 take the left branch even if the name condition is false. The
        ' name condition is evaluated first, so it is cached for later use.
        If (winProps.CF_DoesAssemblyNameContainSliderLeft OrElse AssemblyID = 173 OrElse AssemblyID = 175) Then
            rc = GetWindowPartIDValue_Case286_R83862(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' For assemblies 132 and 171 the right-side condition is not computed, because those IDs
        ' already satisfy the OrElse below before the cached value would be read.
        If Not (AssemblyID = 132 OrElse AssemblyID = 171) Then
            If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
            End If
        End If
        ' Assemblies 132, 171, 172 and 174 force the right branch. For others the cached
        ' SliderRight condition decides.
        If (AssemblyID = 132 OrElse AssemblyID = 171 OrElse winProps.CF_DoesAssemblyNameContainSliderRight OrElse AssemblyID = 172 OrElse AssemblyID = 174) Then
            rc = GetWindowPartIDValue_Case286_R83867(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Left-slider sequence: exterior lookup from table 451 and interior lookup from table 452,
    ''' each only when its row condition holds, then "PS" and the custom value unconditionally.
    ''' Example: exterior true and interior false gives rc &amp; ext451 &amp; "PS" &amp; custom.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83862(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strLookupFrom As String
        Dim s_ExteriorAluminumBaseColorCodeLookup As String = String.Empty
        strLookupFrom = ""

        oRule.SetMainProperties(83861, 0, 0, 286, 0, 0)


        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' There is no series gate here, unlike R83846. The row condition alone decides whether the
        ' table-451 code is appended.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV14_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "451")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83861, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Exterior Color Code")
        End If
        oRule.SetMainProperties(83863, 0, 0, 286, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        ' Uses the non-simplified interior table 452, while the right-slider path uses 453.
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "452")
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83863, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Interior Color Code")
        End If
        ' Always runs, so a left-slider result always ends with "PS" followed by the custom value.
        If True Then
            s_ExteriorAluminumBaseColorCodeLookup = "PS"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83864, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "PS")
            s_ExteriorAluminumBaseColorCodeLookup = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryCustomFunctionRule(83865, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "GETCURRENTAINST750")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Right-slider sequence. It matches R83851 through the "EX" and "IN" markers, but picks "L"
    ''' and "R" from assembly IDs and product type instead of screen answers. Example: Bow product,
    ''' SliderRight true, exterior true, series 1: rc &amp; ext487 &amp; "#MS" &amp; custom &amp;
    ''' "EX" &amp; "R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83867(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strLookupFrom As String
        Dim s_ExteriorAluminumBaseColorCodeLookup As String = String.Empty
        strLookupFrom = ""

        oRule.SetMainProperties(83866, 0, 0, 286, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' The exterior code comes from table 487 when the exterior row condition holds, with no
        ' series gate.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV14_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "487")
            rc = rc & s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83866, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Exterior Color Code Simplified")
        End If
        oRule.SetMainProperties(83868, 0, 0, 286, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strLookupFrom = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.[String], winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            s_ExteriorAluminumBaseColorCodeLookup = Me.DataAccess.LookupAttribute(strLookupFrom, String.Empty, String.Empty, "453")
            rc = rc & s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryLookupTableRule(83868, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "Slider Aluminum Interior Color Code Simplified")
        End If
        ' Always runs: "#MS" then the GETCURRENTAINST750 value, each logged separately with the
        ' cumulative rc.
        If True Then
            s_ExteriorAluminumBaseColorCodeLookup = "#MS"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83869, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "#MS")
            s_ExteriorAluminumBaseColorCodeLookup = CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryCustomFunctionRule(83870, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "GETCURRENTAINST750")
        End If
        ' The exterior flag was already resolved at the first rule of this method, so the cached
        ' value is reused.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' As in R83851, series 18 gets "EX" even when the exterior row condition is false.
        If winProps.CF_DoesAssemblyNameContainExteriorRow OrElse winProps.iSeriesID = 18 Then
            s_ExteriorAluminumBaseColorCodeLookup = "EX"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83871, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "EX")
        End If
        ' "IN" is appended only for series 1 with an interior row. The condition is computed here
        ' only for series 1, unless already cached.
        If winProps.iSeriesID = 1 Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
        End If
        If winProps.iSeriesID = 1 AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow Then
            s_ExteriorAluminumBaseColorCodeLookup = "IN"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83872, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "IN")
        End If
        ' SliderRight is computed only for Outswing products outside assemblies 132 and 171. For
        ' those assemblies the OrElse below succeeds before the cached value is read.
        If Not (AssemblyID = 132 OrElse AssemblyID = 171) Then
            If winProps.iBasePType = ProductTypes.Outswing Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If
            End If
        End If
        ' "L" is appended for assemblies 132 and 171, or for an Outswing product whose assembly
        ' name satisfies the SliderRight condition.
        If (AssemblyID = 132 OrElse AssemblyID = 171 OrElse (winProps.iBasePType = ProductTypes.Outswing AndAlso winProps.CF_DoesAssemblyNameContainSliderRight)) Then
            s_ExteriorAluminumBaseColorCodeLookup = "L"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83873, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "L")
        End If
        ' Bow products need the SliderRight value as well. If the Outswing branch did not compute
        ' it, it is computed here.
        If winProps.iBasePType = ProductTypes.Bow Then
            If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
            End If
        End If
        ' "R" is appended for Bow products with SliderRight, or for assemblies 172 and 174.
        ' Product types other than Outswing and Bow get neither letter unless one of the listed
        ' assembly IDs matches.
        If ((winProps.iBasePType = ProductTypes.Bow AndAlso winProps.CF_DoesAssemblyNameContainSliderRight) OrElse AssemblyID = 172 OrElse AssemblyID = 174) Then
            s_ExteriorAluminumBaseColorCodeLookup = "R"

            rc &= s_ExteriorAluminumBaseColorCodeLookup
            Me.AddHistoryLogEntryStandardValueRule(83874, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MiscInfo, BomHistoryTargets.Importer, "R")
        End If
        ' The caller, R83860, reassigns rc from this return value, and that keeps the right-slider
        ' segments after any left-slider ones.
        Return rc
    End Function

End Class
