' Works out the text value of a window bill-of-materials instruction by running ordered blocks of
' rules against the answers stored on a window-info object. Each block that matches overwrites rc
' and writes a history entry, so the last matching block decides the result. Case 897 is the entry
' point: it builds a BOMRule wired to the window, its parent wrapping and grille app, then hands
' rc, the rule and the window info down a chain of helpers. Each helper takes rc by value and
' returns it, so a helper that matches nothing passes the incoming value straight back.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.MFJPKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Sets rc from the paint answer. A "Same" answer looks up the paint colour in attribute 88;
    ''' "Exterior" or "Different" looks up the exterior colour in attribute 166. If the answer
    ''' matches neither, the rc passed in comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case30_R74415(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
      ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV30, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLookup As String
        Dim sValue As String = System.String.Empty

        sLookup = ""

        ' The main properties go on the shared oRule before the condition is read, because
        ' CSRuleVariableValue receives oRule and so sees this rule's context. The id given here is
        ' the same one passed to the history entry below.
        oRule.SetMainProperties(74414, 0, 30, 0, 0, 0)

        ' The answer is compared by exact string, so any other value, including empty, skips this
        ' block.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.Permanent, "Color / Finish", "Paint Color"))
            ' The lookup key is the stored paint-colour answer, read with RuleSections.Permanent,
            ' whereas the condition above reads with RuleSections.None. Whatever the lookup
            ' returns, even empty, replaces rc.
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "88")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(74414, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Color")
        End If

        oRule.SetMainProperties(74416, 0, 30, 0, 0, 0)

        ' The paint answer is read again for the second comparison. "Exterior" and "Different"
        ' cannot equal the "Same" string tested above, so one paint answer fires at most one of
        ' these two blocks.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
          OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Permanent, "Color / Finish", "Exterior Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "166")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(74416, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Exterior Color")
        End If

        ' When no block matched, this is still the caller's rc, not an empty string.
        Return rc

    End Function

    ''' <summary>
    ''' Builds rc from base colour, series and paint answers in a fixed order where later matches
    ''' win. Example: series 5 with base colour "White #141" first gets the base-colour display
    ''' name, which the next block replaces with "W141". Series 19 gets the display name, then the
    ''' lookup from attribute 503. A paint block at the end can replace either result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case30_R66797(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
      ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV30, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLookup As String
        Dim sValue As String = System.String.Empty

        sLookup = ""

        ' No SetMainProperties call comes before this block, so oRule still holds whatever rule
        ' state it had on entry. The history entry names rule 53189 directly.
        If (winProps.iSeriesID <> 1) AndAlso (winProps.iSeriesID <> 18) Then
            sValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Base Color")
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(53189, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", "Base Color", "Base Color")
        End If

        oRule.SetMainProperties(68723, 0, 30, 0, 0, 0)

        ' Series 1 and 18 are left out of both base-colour literals. They are handled only by the
        ' exterior-aluminium blocks further down.
        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV15_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") Then
            sValue = "W141"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(68723, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "W141")
        End If

        oRule.SetMainProperties(68724, 0, 30, 0, 0, 0)

        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV15_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") Then
            sValue = "W137"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(68724, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "W137")
        End If

        ' For series 19 and 24, this lookup overwrites any base-colour value set above, because it
        ' runs later.
        oRule.SetMainProperties(68736, 0, 30, 0, 0, 0)

        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            oRule.SetLookupProperties(415, 503, "Slider Bellevue Prestige Aluminium Colors")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Permanent, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "503")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(68736, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Slider Bellevue Prestige Aluminium Colors")
        End If

        oRule.SetMainProperties(66798, 0, 30, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads as (series 1 and answer not "White #137
        ' (Cream)") or series 18. Series 18 therefore takes the display name whatever its
        ' aluminium answer is.
        If (winProps.iSeriesID = 1) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "White #137 (Cream)") OrElse _
            (winProps.iSeriesID = 18) Then
            sValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Exterior Aluminum Base Color")
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(66798, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", "Base Color", "Exterior Aluminum Base Color")
        End If

        oRule.SetMainProperties(72647, 0, 30, 0, 0, 0)

        ' This is the complement of the series-1 half above: series 1 with the cream answer gets
        ' the literal "W137" in place of the display name.
        If (winProps.iSeriesID = 1) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)") Then
            sValue = "W137"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(72647, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "W137")
        End If


        ' The paint blocks run last, so a painted window's lookup result replaces any base-colour
        ' or aluminium value chosen above. Example: series 19 with paint "Exterior" ends with the
        ' attribute-166 lookup, not the attribute-503 one.
        oRule.SetMainProperties(53191, 0, 30, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
          OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Permanent, "Color / Finish", "Exterior Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "166")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(53191, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Exterior Color")
        End If

        oRule.SetMainProperties(53193, 0, 30, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.Permanent, "Color / Finish", "Paint Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "88")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(53193, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Color")
        End If
        ' Returns the value from the last block that fired, or the incoming rc if none did.
        Return rc
    End Function

    ''' <summary>
    ''' Entry for instruction 897. It wires a fresh BOMRule to the source window, its ParentWrapping
    ''' and its Grilleapp. It then builds the window info and lookup attributes that the helpers
    ''' read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case897(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oRule As BOMRule = Nothing
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oWin As AWindow = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes = Nothing
        Dim winProps As WindowInfo_WNAIV897 = Nothing
        oWin = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        ' One BOMRule instance is shared by every helper in this chain. Each block resets its main
        ' properties before use, so its state comes from the most recent block.
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        ' The window info is created once here and passed down. The custom-condition cache it
        ' carries therefore lives for this single evaluation.
        winProps = New WindowInfo_WNAIV897(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The empty check stops IndexOf from running on a null value. The match is
        ' case-insensitive and can fall anywhere, so a base type such as "Sliding Door" qualifies.
        If (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso (winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            rc = GetWindowInstructionValue_Case897_R70704(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            Return rc
        End If
        ' Windows whose base type does not contain "sliding" get an empty string.
        Return rc
    End Function

    ''' <summary>
    ''' Evaluates the custom condition "AcI805Cfr" lazily and caches it on winProps. It then runs
    ''' exactly one of two rule sets: R70706 when the condition is true, R70712 when it is false.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case897_R70704(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
      ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV897, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' CFNotSet marks the cache as empty. After the first evaluation the flag is cleared, so
        ' CustomCondition is called at most once per winProps.
        If winProps.CFNotSet_AcI805Cfr Then
            winProps.CF_AcI805Cfr = CustomCondition("AcI805Cfr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI805Cfr = False
        End If
        If winProps.CF_AcI805Cfr Then
            rc = GetWindowInstructionValue_Case897_R70706(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' By this point the flag was cleared above, so this check normally does nothing and the
        ' cached result is reused. That keeps the two branches mutually exclusive.
        If winProps.CFNotSet_AcI805Cfr Then
            winProps.CF_AcI805Cfr = CustomCondition("AcI805Cfr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI805Cfr = False
        End If
        If Not winProps.CF_AcI805Cfr Then
            rc = GetWindowInstructionValue_Case897_R70712(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Rule set used when the custom condition holds. It gives literal base-colour texts "Blanc
    ''' #141" and "Blanc-Crème #137" for series other than 1 and 18. It looks up aluminium colours
    ''' in attribute 516 for series 1, 18, 19 and 24, and paint colours in attributes 513 and 521.
    ''' Later matches overwrite earlier ones.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case897_R70706(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
      ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV897, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLookup As String
        Dim sValue As String = System.String.Empty

        sLookup = ""

        oRule.SetMainProperties(70698, 0, 897, 0, 0, 0)

        ' Series 19 and 24 can match both this literal and the aluminium lookup below. Because the
        ' lookup runs later, it wins for those series.
        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") Then
            sValue = "Blanc #141"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(70698, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Blanc #141")
        End If

        oRule.SetMainProperties(70699, 0, 897, 0, 0, 0)

        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") Then
            sValue = "Blanc-Crème #137"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(70699, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Blanc-Crème #137")
        End If

        oRule.SetMainProperties(70700, 0, 897, 0, 0, 0)

        ' The lookup key is the stored exterior aluminium answer. Whatever attribute 516 returns
        ' replaces rc, including an empty result.
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
            oRule.SetLookupProperties(425, 516, "Frame Aluminum Exterior Color Desc (FR)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Permanent, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "516")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70700, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Frame Aluminum Exterior Color Desc (FR)")
        End If

        oRule.SetMainProperties(70702, 0, 897, 0, 0, 0)

        ' The paint blocks come after the base-colour blocks, so a painted window's description
        ' replaces the base-colour one.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
          OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            oRule.SetLookupProperties(422, 513, "Paint Exterior Color Desc (FR)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Permanent, "Color / Finish", "Exterior Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "513")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70702, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Exterior Color Desc (FR)")
        End If

        oRule.SetMainProperties(70703, 0, 897, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            oRule.SetLookupProperties(430, 521, "Paint Color Desc (FR)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Permanent, "Color / Finish", "Paint Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "521")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70703, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Color Desc (FR)")
        End If

        ' Returns the last value set, or the incoming rc if no block matched.
        Return rc

    End Function

    ''' <summary>
    ''' Counterpart of R70706 for when the custom condition is false. It uses English literals and
    ''' attributes 518, 512 and 520, and runs its blocks in the order 70707, 70709, 70708, 70710,
    ''' 70711.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case897_R70712(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
      ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV897, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLookup As String
        Dim sValue As String = System.String.Empty

        sLookup = ""

        ' Unlike R70706, the "White #141" literal here runs before the aluminium lookup. For
        ' series 19 and 24 the lookup below therefore replaces it.
        oRule.SetMainProperties(70707, 0, 897, 0, 0, 0)

        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") Then
            sValue = "White #141"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(70707, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "White #141")
        End If

        oRule.SetMainProperties(70709, 0, 897, 0, 0, 0)

        ' Series 1, 18, 19 and 24 take their frame colour text from attribute 518, keyed by the
        ' exterior aluminium answer.
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
            oRule.SetLookupProperties(427, 518, "Frame Aluminum Exterior Color Desc (EN)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Permanent, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "518")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70709, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Frame Aluminum Exterior Color Desc (EN)")
        End If

        oRule.SetMainProperties(70708, 0, 897, 0, 0, 0)

        ' This block runs after the aluminium lookup. Example: series 19 with base colour "Cream
        ' White #137" ends with "Cream-White #137", whereas R70706 ends with the attribute-516
        ' lookup for the same window.
        If (winProps.iSeriesID <> 1) AndAlso _
          (winProps.iSeriesID <> 18) AndAlso _
          (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") Then
            sValue = "Cream-White #137"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(70708, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Cream-White #137")
        End If


        oRule.SetMainProperties(70710, 0, 897, 0, 0, 0)

        ' The paint blocks run last, so a painted window's description replaces the base-colour
        ' one.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
          OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            oRule.SetLookupProperties(421, 512, "Paint Exterior Color Desc (EN)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Permanent, "Color / Finish", "Exterior Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "512")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70710, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Exterior Color Desc (EN)")
        End If

        oRule.SetMainProperties(70711, 0, 897, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
            oRule.SetLookupProperties(429, 520, "Paint Color Desc (EN)")
            sLookup = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Permanent, "Color / Finish", "Paint Color"))
            sValue = DataAccess.LookupAttribute(sLookup, System.String.Empty, System.String.Empty, "520")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(70711, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, BomHistoryTargets.Value, "Paint Color Desc (EN)")
        End If


        ' Returns the last value set, or the incoming rc if no block matched.
        Return rc

    End Function



End Class
