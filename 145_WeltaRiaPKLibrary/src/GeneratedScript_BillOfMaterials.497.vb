' Builds part-identifier strings for the case-193 window lookup. A code string rc passes through
' rule functions that test configuration answers from winProps, and each function returns rc with
' a fragment prefixed, appended or substituted. Each change is recorded through
' AddHistoryLogEntryStandardValueRule with a rule number and the fragment. The one oRule object is
' passed along the chain and is re-set with SetMainProperties before most tested conditions.
' R67051 picks a branch by product type. R80241 resets rc and routes through screen-color and
' paint functions down to the base-color functions that append color codes.
Imports System.Math
Imports WeltaRia.PKLibrary.RuleVariableModule
Imports Microsoft.VisualBasic


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Generated Code "

#Region " GetWindowPartIDValue() "

#Region " Case 193 "


    ''' <summary>
    ''' Wraps rc with series-24 color prefixes and always ends it with VSC. Both prefix blocks can
    ''' fire for the same window, and the later prefix goes in front of the earlier one. With series
    ''' 24, base color Black and paint Exterior, rc X becomes RV__X, then BV__RV__X, then
    ''' BV__RV__XVSC.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R72534(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' sTemp holds the fragment added by the current block; the log call receives both the new
        ' rc and this fragment.
        Dim sTemp As String = String.Empty
        ' Rule 89937 is set on oRule before its condition is evaluated, and the same number is
        ' logged if the block fires.
        oRule.SetMainProperties(89937, 0, 0, 193, 0, 0)
        ' RV__ applies in three cases: any series other than 24; series 24 when the exterior base
        ' color is none of Black, Commercial Brown and White; or series 24 when the paint answer
        ' is something besides Unanswered, No and Interior. Series 24 with a White base and paint
        ' No fails all three clauses and gets no RV__.
        If (winProps.iSeriesID <> 24 OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "Interior")) Then
            sTemp = "RV__"
            rc = sTemp & rc
            ' Logged as an Add, because the fragment goes in front of rc; appended suffixes below
            ' are logged as Change.
            AddHistoryLogEntryStandardValueRule(89937, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "RV__")
        End If


        oRule.SetMainProperties(89938, 0, 0, 193, 0, 0)
        ' BV__ needs series 24 and either a Black or Commercial Brown base, or a White base whose
        ' paint answer is none of the three exterior-painted answers. Series 24, White base and
        ' paint No therefore gives BV__XVSC with no RV__.
        If ((winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")) Then
            sTemp = "BV__"
            rc = sTemp & rc
            AddHistoryLogEntryStandardValueRule(89938, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "BV__")
        End If


        ' Unconditional: VSC is appended after any prefixes and logged under rule 85756, without a
        ' SetMainProperties call for that number.
        If (True) Then
            sTemp = "VSC"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85756, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "VSC")
        End If

        ' rc is ByVal, so the built string reaches the caller only through this return value.
        Return rc

    End Function


    ''' <summary>
    ''' Appends -23 only when the call height value equals exactly 81; any other value returns rc
    ''' unchanged. The change is logged under rule 89714, not the number in the function name.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R89717(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        If (winProps.DV16_CallHeightValue = 81) Then
            sTemp = "-23"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(89714, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "-23")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Dispatches on product type. The two tests are complements, so exactly one callee runs and
    ''' its result replaces rc. SingleNarrowStationary goes to R80241, and every other type goes to
    ''' R80242.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R67051(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If (winProps.iPType = ProductTypes.SingleNarrowStationary) Then
            rc = Me.GetWindowPartIDValue_Case193_R80241(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType <> ProductTypes.SingleNarrowStationary) Then
            rc = Me.GetWindowPartIDValue_Case193_R80242(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Starts the single narrow stationary code from scratch: rc is replaced by SV__, so the
    ''' incoming value is discarded. A color code is then appended by the screen-color branch, and
    ''' an assembly suffix comes last. With screen Follow Exterior Panel Color, paint No, exterior
    ''' base White and assembly 24, rc goes SV__, then SV__VW, then SV__VWLVC-L.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R80241(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        If (True) Then
            sTemp = "SV__"
            ' Assignment, not concatenation, and logged with the Comment action rather than
            ' Change.
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(80240, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Comment, BomHistoryTargets.Value, "SV__")
        End If

        oRule.SetMainProperties(80505, 0, 0, 0, 0, 0)
        ' A screen color that follows the exterior panel takes the exterior color path through
        ' R80505.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.ListofValues, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.Undefined, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") Then
            rc = Me.GetWindowPartIDValue_Case193_R80505(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(80504, 0, 0, 0, 0, 0)
        ' An Unanswered screen color is treated like Follow Interior Panel Color. Any other answer
        ' skips both branches and leaves rc as SV__, plus a possible assembly suffix.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.ListofValues, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.Undefined, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.ListofValues, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.Undefined, "Screen", "Slider Screen Color ")) = "Unanswered")) Then
            rc = Me.GetWindowPartIDValue_Case193_R80504(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' Assembly suffixes are appended after the color code. The two ids differ, so at most one
        ' suffix is added, and other assemblies get none.
        If (AssemblyID = 24) Then
            sTemp = "LVC-L"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85761, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "LVC-L")
        End If


        If (AssemblyID = 39) Then
            sTemp = "LVCDL"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85791, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "LVCDL")
        End If

        ' The result carries no trace of the rc passed in, because of the reset above.
        Return rc

    End Function


    ''' <summary>
    ''' Chooses how the exterior color code is derived from the paint answer. No or Interior uses
    ''' the exterior aluminum base color (R85038); Exterior or either Yes answer uses the paint or
    ''' exterior color answers (R85039). The two answer sets do not overlap, so an answer in
    ''' neither, such as Unanswered, adds no color code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R80505(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(85038, 0, 0, 0, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Interior")) Then
            rc = Me.GetWindowPartIDValue_Case193_R85038(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(85039, 0, 0, 0, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")) Then
            rc = Me.GetWindowPartIDValue_Case193_R85039(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Appends a two-letter code for the exterior aluminum base color: Commercial Brown gives BR,
    ''' Black gives BK, Clear Anodized gives AN and White gives VW. The four literals differ, so one
    ''' answer matches at most one block, and any other color adds nothing.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85038(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        oRule.SetMainProperties(80244, 0, 0, 193, 0, 0)
        ' Each comparison builds a new RuleVariable and calls CSRuleVariableValue again rather
        ' than reusing one looked-up value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            sTemp = "BR"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(80244, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BR")
        End If

        oRule.SetMainProperties(85037, 0, 0, 193, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") Then
            sTemp = "BK"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85037, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BK")
        End If

        oRule.SetMainProperties(85042, 0, 0, 193, 0, 0)
        ' Clear Anodized maps to AN only on the base-color paths; the painted path in R85039 has
        ' no AN outcome.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized") Then
            sTemp = "AN"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85042, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "AN")
        End If


        oRule.SetMainProperties(80243, 0, 0, 193, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
            sTemp = "VW"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(80243, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "VW")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Appends the color code for painted exteriors from two answers, paint color and exterior
    ''' color. BR fires if either answer is the brown value and BK if either is the black value, so
    ''' paint color brown with exterior color black yields BRBK.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85039(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        oRule.SetMainProperties(85041, 0, 0, 193, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListofValues, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Undefined, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListofValues, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Undefined, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")) Then
            sTemp = "BR"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85041, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BR")
        End If

        oRule.SetMainProperties(85043, 0, 0, 193, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListofValues, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Undefined, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListofValues, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Undefined, "Color / Finish", "Exterior Color")) = "A-23 gentek black")) Then
            sTemp = "BK"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85043, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BK")
        End If

        oRule.SetMainProperties(88293, 0, 0, 193, 0, 0)
        ' VW is the fallback and requires neither answer to be the brown or black value. It
        ' therefore never combines with BR or BK, and any other pair of values ends rc in VW.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListofValues, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Undefined, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ListofValues, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Undefined, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListofValues, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Undefined, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.ListofValues, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Undefined, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")) Then
            sTemp = "VW"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(88293, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "VW")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Interior-side counterpart of R80505, reached when the screen follows the interior panel or
    ''' is unanswered. Paint No or Exterior uses the interior aluminum base color via R85044;
    ''' Interior or either Yes answer goes to R85047. The split differs from R80505, where Exterior
    ''' led to the painted path and Interior to the base color.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R80504(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(85044, 0, 0, 0, 0, 0)
        ' An Unanswered paint answer matches neither this test nor the next, so rc keeps only SV__
        ' and any assembly suffix.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Exterior")) Then
            rc = Me.GetWindowPartIDValue_Case193_R85044(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(85047, 0, 0, 0, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.ListofValues, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Undefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")) Then
            rc = Me.GetWindowPartIDValue_Case193_R85047(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Same mapping as R85038, but read from the interior aluminum base color: Commercial Brown
    ''' gives BR, Black BK, Clear Anodized AN and White VW, and anything else adds nothing. With rc
    ''' SV__ and an interior White base, rc becomes SV__VW.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85044(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                       ByVal winProps As WindowInfo_WNPC193, _
                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty
        oRule.SetMainProperties(80503, 0, 0, 193, 0, 0)
        ' As in the exterior version, each block sets oRule to the rule number it logs before
        ' testing the answer.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            sTemp = "BR"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(80503, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BR")
        End If

        oRule.SetMainProperties(85045, 0, 0, 193, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") Then
            sTemp = "BK"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85045, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "BK")
        End If

        oRule.SetMainProperties(85046, 0, 0, 193, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized") Then
            sTemp = "AN"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(85046, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "AN")
        End If

        oRule.SetMainProperties(80502, 0, 0, 193, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.ListofValues, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Undefined, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
            sTemp = "VW"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(80502, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Change, BomHistoryTargets.Value, "VW")
        End If

        Return rc

    End Function


#End Region

#End Region

#End Region

End Class
