' Builds part identifier strings for window case 46 by passing a string, rc, through a tree of
' rule functions. Each function returns rc with a prefix, a suffix or a full replacement chosen
' from the window's answered options in winProps. The sliding-window path runs from
' GetWindowPartIDValue_Case46_R67053 into R80254. R80254 resets rc and then branches on screen
' colour, then on the paint answer, down to leaf functions that append a two-letter colour code.
' Before each rule is tested, its number is set on the shared oRule with SetMainProperties, and
' CSRuleVariableValue reads the answers through that same object. Every change to rc is logged
' through AddHistoryLogEntryStandardValueRule with the rule number, the new rc and the added
' fragment.
Imports WeltaRia.BOM
Imports System.Xml.Serialization
Imports WeltaRia.ProductLine

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "  Functions  "

#Region "   Inner Functions   "

#Region "   GetWindowPartIDValue_Case46_R72537   "

    ''' <summary>
    ''' Wraps the incoming rc with at most two prefixes and always ends it with "VSC". Example: for
    ''' series 24 with base colour "White (K-1285)" and paint "No", rule 89949 fails and rule 89951
    ''' matches, so "ABC" becomes "BV__ABC" and then "BV__ABCVSC". For any series other than 24,
    ''' only 89949 can match, so "X" becomes "RV__XVSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R72537(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the fragment chosen by the rule that matched last; it only builds rc and is never
        ' returned.
        Dim AdditionalVal As String = String.Empty

        'START 89949
        oRule.SetMainProperties(89949, 0, 0, 46, 0, 0)
        ' Rule 89949 matches in three cases: the series is not 24; the exterior base colour is not
        ' one of the three named colours; or paint has been answered with something other than
        ' "No" or "Interior". Because OrElse short-circuits, later answers are not read once an
        ' earlier clause is true.
        If (Not (winProps.iSeriesID = 24) _
            OrElse _
            (winProps.iSeriesID = 24 _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)")) _
            OrElse _
            (winProps.iSeriesID = 24 _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Unanswered") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "No") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Interior"))) Then
            ' The prefix goes in front of rc, not after it, so any suffixes added later still
            ' follow the original identifier.
            AdditionalVal = "RV__"
            rc = AdditionalVal & rc
            ' The log entry gets rc after the prefix, so the history shows the identifier as it
            ' stands once this rule has applied.
            AddHistoryLogEntryStandardValueRule(89949, _
                rc, AssemblyID, -1, PartID, _
                -1, BomHistoryActions.CalculatedValue, BomHistoryTargets.Exception, "RV__")
        End If
        'START 89951
        oRule.SetMainProperties(89951, 0, 0, 46, 0, 0)
        ' Rule 89951 needs series 24. It matches when the base colour is black or commercial
        ' brown, whatever the paint answer, or when it is white and paint is not one of the three
        ' exterior-painted answers. For black or brown with an exterior paint answer, 89949 also
        ' matched, so this prefix lands in front of "RV__".
        If ((winProps.iSeriesID = 24 _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")) _
            OrElse _
            (winProps.iSeriesID = 24 _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")) _
            OrElse _
            (winProps.iSeriesID = 24 _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Exterior") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)") _
             AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)"))) Then
            ' Prepending again puts "BV__" outside any "RV__" that was already added.
            AdditionalVal = "BV__"
            rc = AdditionalVal & rc
            AddHistoryLogEntryStandardValueRule(89951, _
                rc, AssemblyID, -1, PartID, _
                -1, BomHistoryActions.CalculatedValue, BomHistoryTargets.Exception, "BV__")
        End If

        ' This block has no condition, so "VSC" is appended on every call. It is logged under rule
        ' 85776 without a SetMainProperties call, so oRule still carries rule 89951's settings.
        If True Then
            AdditionalVal = "VSC"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85776, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "VSC")
        End If

        ' The caller must use the returned string, because rc is passed ByVal and the caller's
        ' variable is not changed.
        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R89718   "

    ''' <summary>
    ''' Appends "-23" only when the height value is exactly 81. Any other height, including 0,
    ''' returns rc unchanged. Example: "ABC" with height 81 returns "ABC-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R89718(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim AdditionalVal As String = String.Empty

        ' The test is an exact integer comparison, so a height of 80 or 82 adds nothing.
        If (winProps.DV16_CallHeightValue = 81) Then
            AdditionalVal = "-23"
            rc &= AdditionalVal
            ' Rule 89715 is logged with PartIdentifierAppend because the fragment is added to the
            ' end of rc.
            AddHistoryLogEntryStandardValueRule(89715, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "-23")
        End If
        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R67053   "

    ''' <summary>
    ''' Sends rc down exactly one branch by product type: sliding windows go to R80254, and every
    ''' other type goes to R80256. The second test is the negation of the first, so the two calls
    ''' never both run, and one of them always runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R67053(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If (winProps.iPType = ProductTypes.SlidingWindow) Then
            ' R80254 throws away the incoming rc, so on this branch whatever the caller built
            ' before is lost.
            rc = GetWindowPartIDValue_Case46_R80254(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If Not (winProps.iPType = ProductTypes.SlidingWindow) Then
            rc = GetWindowPartIDValue_Case46_R80256(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R80254   "

    ''' <summary>
    ''' Builds the sliding-window identifier from scratch: a "SV__" base, then a colour code picked
    ''' by the screen-colour answer, then an assembly suffix. Example: screen "Follow Exterior Panel
    ''' Color", paint "No", exterior base "Black (K-90421)" and AssemblyID 39 give "SV__BKLVC-R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R80254(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
            ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim AdditionalVal As String = String.Empty

        ' This block always runs. It assigns "SV__" rather than appending it, which resets rc, and
        ' it is logged as a ScriptVariable action instead of an append.
        If True Then
            AdditionalVal = "SV__"
            rc = AdditionalVal
            AddHistoryLogEntryStandardValueRule(80255, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ScriptVariable, BomHistoryTargets.Exception, "SV__")
        End If

        'START RULE 80513
        oRule.SetMainProperties(80513, 0, 0, 0, 0, 0)

        ' When the screen follows the exterior panel, the colour code comes from the exterior-side
        ' checks in R80513.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.listitem, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") Then
            rc = GetWindowPartIDValue_Case46_R80513(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'START RULE 80512
        oRule.SetMainProperties(80512, 0, 0, 0, 0, 0)

        ' "Unanswered" is handled the same way as following the interior panel. A screen answer
        ' matching neither this test nor the one above adds no colour code, and rc stays "SV__" up
        ' to the assembly suffix.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.listitem, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.listitem, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered") Then
            rc = GetWindowPartIDValue_Case46_R80512(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Assembly 39 and assembly 24 each get their own suffix, and any other AssemblyID gets
        ' none. The two tests cannot both be true, so at most one suffix is added.
        If (AssemblyID = 39) Then
            AdditionalVal = "LVC-R"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85793, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "LVC-R")
        End If
        If (AssemblyID = 24) Then
            AdditionalVal = "LVCQR"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85792, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "LVCQR")
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R80513   "

    ''' <summary>
    ''' Chooses the exterior colour source from the paint answer. An unpainted or interior-only
    ''' window takes its code from the aluminium base colour (R85072). An exterior-painted window
    ''' takes it from the paint and exterior colour answers (R85075). Any other answer, such as
    ''' "Unanswered", calls neither, and rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R80513(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'START 85072
        oRule.SetMainProperties(85072, 0, 0, 0, 0, 0)
        ' "No" and "Interior" both leave the outside unpainted, so the exterior base colour
        ' decides the code.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior") Then
            rc = GetWindowPartIDValue_Case46_R85072(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'START 85075
        oRule.SetMainProperties(85075, 0, 0, 0, 0, 0)
        ' The three answers listed here all paint the exterior.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            rc = GetWindowPartIDValue_Case46_R85075(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R85072   "

    ''' <summary>
    ''' Appends a colour code for the exterior aluminium base colour: brown gives BR, black gives
    ''' BK, clear anodized gives AN and white gives VW. The four literals differ, so one answer
    ''' matches at most one rule. Example: "SV__" with "Clear Anodized" becomes "SV__AN". Any other
    ''' colour adds nothing.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85072(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Only builds rc; the value from the last matching rule is discarded on return.
        Dim AdditionalVal As String = String.Empty

        'START 80511
        oRule.SetMainProperties(80511, 0, 0, 46, 0, 0)
        ' Each rule sets its own number on oRule before its test, so CSRuleVariableValue is
        ' evaluated under the rule being tested.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            AdditionalVal = "BR"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(80511, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BR")
        End If
        'START 85073
        oRule.SetMainProperties(85073, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") Then
            AdditionalVal = "BK"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85073, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BK")
        End If
        'START 85074
        oRule.SetMainProperties(85074, 0, 0, 46, 0, 0)
        ' Clear anodized gets its own code, AN, even though the series-level prefix rules do not
        ' name it.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized") Then
            AdditionalVal = "AN"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85074, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "AN")
        End If
        'START 80252
        oRule.SetMainProperties(80252, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            AdditionalVal = "VW"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(80252, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "VW")
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R85075   "

    ''' <summary>
    ''' Appends a colour code for a painted exterior. BR matches when either the exterior colour or
    ''' the paint colour is the brown answer, and BK matches the same way for black. VW is the
    ''' fallback when neither answer is brown or black. With the exterior colour brown and the paint
    ''' colour black, both BR and BK are appended, in that order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85075(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim AdditionalVal As String = String.Empty

        'START 85076
        oRule.SetMainProperties(85076, 0, 0, 46, 0, 0)
        ' Either field can supply the brown match, so the code is chosen whichever of the two
        ' answers holds it.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.listitem, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.listitem, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") Then
            AdditionalVal = "BR"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85076, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BR")
        End If
        'START 85077
        oRule.SetMainProperties(85077, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.listitem, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.listitem, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") Then
            AdditionalVal = "BK"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85077, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BK")
        End If
        'START 88305
        oRule.SetMainProperties(88305, 0, 0, 46, 0, 0)
        ' Rule 88305 matches only when all four comparisons fail, which is the reverse of both
        ' rules above. So VW never appears together with BR or BK.
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.listitem, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
         AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.listitem, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
         AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.listitem, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") _
         AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.listitem, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") Then
            ' Example: "SV__" with both colour answers set to anything other than the two named
            ' colours becomes "SV__VW".
            AdditionalVal = "VW"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(88305, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "VW")
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R80512   "

    ''' <summary>
    ''' Interior-side counterpart of R80513, used when the screen follows the interior panel or is
    ''' unanswered. Unpainted or interior-only windows go to R85080, which reads the interior base
    ''' colour. Exterior-painted windows go to R85083. Any other paint answer leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R80512(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'START 85080
        oRule.SetMainProperties(85080, 0, 0, 0, 0, 0)
        ' The rule numbers set here (85080, 85083) differ from the exterior side's, so log entries
        ' and rule context tell the two paths apart.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior") Then
            rc = GetWindowPartIDValue_Case46_R85080(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'START 85083
        oRule.SetMainProperties(85083, 0, 0, 0, 0, 0)
        ' The same three exterior-painted answers as in R80513 route to the painted-colour
        ' handler.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") _
         OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.listitem, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            rc = GetWindowPartIDValue_Case46_R85083(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function


#End Region

#Region "   GetWindowPartIDValue_Case46_R85080   "

    ''' <summary>
    ''' Appends a colour code for the interior aluminium base colour, using the same code map as
    ''' R85072: brown BR, black BK, clear anodized AN, white VW. Example: "SV__" with "White
    ''' (K-1285)" becomes "SV__VW". A colour outside the four adds nothing.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85080(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Only builds rc; the value from the last matching rule is discarded on return.
        Dim AdditionalVal As String = String.Empty

        'START 80253
        oRule.SetMainProperties(80253, 0, 0, 46, 0, 0)
        ' It reads the interior base colour field, not the exterior one, which is the only
        ' difference from R85072 apart from the rule numbers.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            AdditionalVal = "BR"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(80253, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BR")
        End If
        'START 85081
        oRule.SetMainProperties(85081, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") Then
            AdditionalVal = "BK"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85081, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "BK")
        End If
        'START 85082
        oRule.SetMainProperties(85082, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized") Then
            AdditionalVal = "AN"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(85082, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "AN")
        End If
        'START 80510
        oRule.SetMainProperties(80510, 0, 0, 46, 0, 0)
        ' White is checked last, but the order does not change the result, because only one of the
        ' four literals can match.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.listitem, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
            AdditionalVal = "VW"
            rc &= AdditionalVal
            AddHistoryLogEntryStandardValueRule(80510, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIdentifierAppend, BomHistoryTargets.Exception, "VW")
        End If

        ' The returned rc goes back through R80512 and R80254, which then add the assembly suffix.
        Return rc
    End Function


#End Region

#End Region

#End Region

End Class
