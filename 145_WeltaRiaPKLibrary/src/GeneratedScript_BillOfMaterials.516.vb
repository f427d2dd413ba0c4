' Builds a bill-of-materials part ID string for case-46 windows by passing the working string rc
' through a chain of rule routines, each of which tests window answers from winProps and returns a
' new rc. The branching routine R70028 picks one of two top-vent builders by product type. Each
' builder overwrites rc with "TV__", calls color routines according to the Paint answer, and then
' appends suffix codes. Every rule that fires logs its rule id, rc and value through
' AddHistoryLogEntryStandardValueRule, marked modified when rc is replaced and appended when it
' grows. oRule is shared by all routines and is re-stamped with SetMainProperties before the
' answer checks of a rule. Because rc is a ByVal String, callers only see changes through the
' returned value.
Imports WeltaRia
Imports WeltaRia.DataAccess.New_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Internal Script Routines"

#Region "GetWindowPartIDValue"

    ''' <summary>
    ''' Lookup routine that only appends to rc and never shortens it. Three independent rules run in
    ''' order, and each first stamps oRule with its id and then compares the paint color and
    ''' interior color answers. The brown and black rules do not exclude each other: with paint A-19
    ''' and interior A-23, an rc of "X" becomes "XBK". "W" needs all four comparisons to fail, so it
    ''' is never added together with "B" or "K".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85090(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        'rule contains results
        oRule.SetMainProperties(85091, 0, 0, 46, 0, 0)

        ' The flag holds the OR of two answer checks for rule 85091, and the interior color is
        ' read only if the paint color fails.
        Dim VF_ExampleOperands_Reveal_BR8_MatchOR As Boolean
        'V_ExampleOperands_Reveal_BR8_Match
        'V_ColorFinish_PaintColorAnswer is A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_BR8_MatchOR = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        ' The If Not guard gives the OR its short-circuit: a paint-color match skips the second
        ' CSRuleVariableValue call and its new RuleVariable.
        If Not VF_ExampleOperands_Reveal_BR8_MatchOR Then   'OR
            'V_ColorFinish_InteriorColorAnswer is A-19 gentek commercial brown
            VF_ExampleOperands_Reveal_BR8_MatchOR = (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.General, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        End If
        If VF_ExampleOperands_Reveal_BR8_MatchOR Then
            'A-19 gentek commercial brown
            sBomProductValue = "B"
            ' Appending keeps the prefix built by earlier routines, and the history entry records
            ' rc after the append.
            rc += sBomProductValue

            ' The id passed here matches the one given to SetMainProperties for this block. The
            ' action is appended because rc grew.
            AddHistoryLogEntryStandardValueRule(85091, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "B")
        End If

        'rule contains results
        oRule.SetMainProperties(85092, 0, 0, 46, 0, 0)

        ' Evaluated on its own and unaware of whether "B" was already appended, so both letters
        ' can land in rc.
        Dim VF_ExampleOperands_Reveal_BK8_MatchOR As Boolean
        'V_ExampleOperands_Reveal_BK8_Match
        'V_ColorFinish_PaintColorAnswer is A-23 gentek black
        VF_ExampleOperands_Reveal_BK8_MatchOR = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        ' Same short-circuit: the interior color is read only when the paint color is not A-23.
        If Not VF_ExampleOperands_Reveal_BK8_MatchOR Then   'OR
            'V_ColorFinish_InteriorColorAnswer is A-23 gentek black
            VF_ExampleOperands_Reveal_BK8_MatchOR = (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.General, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        End If
        ' Example: paint A-23 with any interior turns "X" into "XK".
        If VF_ExampleOperands_Reveal_BK8_MatchOR Then
            'A-23 gentek black
            sBomProductValue = "K"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85092, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "K")
        End If

        'rule contains results
        oRule.SetMainProperties(88311, 0, 0, 46, 0, 0)

        ' An AND of four negated checks, which is the complement of the brown and black rules
        ' combined. AndAlso stops reading answers at the first one that matches A-19 or A-23.
        Dim VF_ExampleOperands_Reveal_BA8_MatchR As Boolean
        'V_ExampleOperands_Reveal_BA8_Match
        'V_ColorFinish_PaintColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_BA8_MatchR = Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        'and V_ColorFinish_PaintColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_BA8_MatchR = VF_ExampleOperands_Reveal_BA8_MatchR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        'and V_ColorFinish_InteriorColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_BA8_MatchR = VF_ExampleOperands_Reveal_BA8_MatchR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.General, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown"
        'and V_ColorFinish_InteriorColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_BA8_MatchR = VF_ExampleOperands_Reveal_BA8_MatchR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.General, "Color / Finish", "Interior Color")) <> "A-23 gentek black"
        ' Example: paint and interior both some third color gives "X" → "XW".
        If VF_ExampleOperands_Reveal_BA8_MatchR Then
            'W
            sBomProductValue = "W"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(88311, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "W")
        End If

        ' The caller must assign this result, because the appends above changed only the local
        ' copy of rc.
        Return rc

    End Function

    ''' <summary>
    ''' Branching rule that does not edit rc itself but hands it to one top-vent builder. Both
    ''' builders begin by overwriting rc with "TV__", so whatever rc the caller passes in is
    ''' discarded on either path.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R70028(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Branching Rule
        Dim VG_ProductType_VSR_WindowR As Boolean
        'G_ProductType_VSR_Window
        VG_ProductType_VSR_WindowR = winProps.iPType = ProductTypes.VertSlidingRectWindow
        ' Vertical sliding rect windows go to R80261.
        If VG_ProductType_VSR_WindowR Then
            'R_BaseUnit_TopVentSection
            rc = GetWindowPartIDValue_Case46_R80261(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' This is computed as a separate flag rather than an Else. Neither builder assigns
        ' winProps.iPType, so this test is the exact complement of the one above and exactly one
        ' builder runs.
        Dim VG_ProductType_NotVSR_WindowR As Boolean
        'G_ProductType_NotVSR_Window
        VG_ProductType_NotVSR_WindowR = Not winProps.iPType = ProductTypes.VertSlidingRectWindow
        ' Every other product type goes to R80260.
        If VG_ProductType_NotVSR_WindowR Then
            'R_BaseUnit_TopVentSection
            rc = GetWindowPartIDValue_Case46_R80260(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns the string produced by whichever builder ran.
        Return rc
    End Function

    ''' <summary>
    ''' Top-vent builder for VSR windows. It resets rc to "TV__", runs color routines chosen by the
    ''' Paint answer, then appends a suffix chosen by AssemblyID. The first and third Paint tests
    ''' are identical, so a painted answer runs R85802 and then R85106, while "No" or "Interior"
    ''' runs only R85105. Any other Paint answer leaves rc at "TV__" before the suffix.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R80261(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        ' The condition is constant True, so this block always runs. No SetMainProperties call
        ' precedes it, so oRule still carries whatever state the caller left.
        Dim VF_Reveal_TopVentSectionV4R As Boolean
        'F_Reveal_TopVentSection
        VF_Reveal_TopVentSectionV4R = True
        If VF_Reveal_TopVentSectionV4R Then
            sBomProductValue = "TV__"
            ' Assignment, not append: the incoming rc is dropped, which is why this entry is
            ' logged as modified under 70026.
            rc = sBomProductValue

            AddHistoryLogEntryStandardValueRule(70026, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.boMaterials, "TV__")
        End If

        'rule contains results
        oRule.SetMainProperties(85802, 0, 0, 0, 0, 0)

        ' Rule 85802 checks the Paint answer against three values and stops at the first match.
        Dim VF_ExampleOperands_Reveal_TV___Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TV___Mullion4
        'V_ColorFinish_PaintAnswer is Exterior
        VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Exterior"
        ' Each later comparison runs only while the flag is still False. An "Exterior" answer
        ' therefore skips the two re-reads of the same question.
        If Not VF_ExampleOperands_Reveal_TV___Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Same)
            VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not VF_ExampleOperands_Reveal_TV___Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Different)
            VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        ' R85802 may replace rc with "RV__". It must run before R85106 appends its color code, or
        ' that code would be overwritten.
        If VF_ExampleOperands_Reveal_TV___Mullion4R Then
            'R_Reveal_TV_____Mullion
            rc = GetWindowPartIDValue_Case46_R85802(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'rule contains results
        oRule.SetMainProperties(85105, 0, 0, 0, 0, 0)

        ' "No" and "Interior" share no value with the three-value tests, so for a single Paint
        ' answer this path never runs alongside R85802 or R85106.
        Dim VF_ExampleOperands_Reveal_TV__I_Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TV__I_Mullion4
        'V_ColorFinish_PaintAnswer is No
        VF_ExampleOperands_Reveal_TV__I_Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "No"
        If Not VF_ExampleOperands_Reveal_TV__I_Mullion4R Then   'OR
            'V_ColorFinish_PaintAnswer is Interior
            VF_ExampleOperands_Reveal_TV__I_Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Interior"
        End If
        ' R85105 appends a code based on the exterior aluminum base color to the "TV__" prefix.
        If VF_ExampleOperands_Reveal_TV__I_Mullion4R Then
            'R_Reveal_TV__I__Mullion
            rc = GetWindowPartIDValue_Case46_R85105(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'rule contains results
        oRule.SetMainProperties(85106, 0, 0, 0, 0, 0)

        ' This repeats the 85802 condition. R85802 does not touch winProps in its shown code, so
        ' both routines run whenever either does.
        Dim VF_ExampleOperands_Reveal_TVI__Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TVI__Mullion4
        'V_ColorFinish_PaintAnswer is Exterior
        VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Exterior"
        If Not VF_ExampleOperands_Reveal_TVI__Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Same)
            VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not VF_ExampleOperands_Reveal_TVI__Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Different)
            VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        ' Example: Paint "Exterior" with paint color A-23. R85802 leaves "TV__" because black
        ' fails its test, and R85106 appends "BK", giving "TV__BK".
        If VF_ExampleOperands_Reveal_TVI__Mullion4R Then
            'R_Reveal_TV_I_Mullion
            rc = GetWindowPartIDValue_Case46_R85106(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' AssemblyID 24 and 39 are distinct, so at most one suffix is added and other ids add
        ' none. Neither suffix rule calls SetMainProperties.
        Dim VF_Product_Mullion_VSC_QR_CPR As Boolean
        'F_Product_Mullion_VSC_QR_CP
        VF_Product_Mullion_VSC_QR_CPR = AssemblyID = 24
        ' Example: a painted answer with no brown or black color and AssemblyID 24 goes "TV__" →
        ' "RV__" → "RV__VW" → "RV__VWVSCQR".
        If VF_Product_Mullion_VSC_QR_CPR Then
            sBomProductValue = "VSCQR"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85798, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "VSCQR")
        End If

        Dim VF_Product_Mullion_VSC_R_LR As Boolean
        'F_Product_Mullion_VSC_R_L
        VF_Product_Mullion_VSC_R_LR = AssemblyID = 39
        ' AssemblyID 39 takes this branch instead, e.g. "TV__BK" → "TV__BKVSC-R".
        If VF_Product_Mullion_VSC_R_LR Then
            sBomProductValue = "VSC-R"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85799, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "VSC-R")
        End If

        ' Returns the prefix, any color code and the assembly suffix joined in that order.
        Return rc

    End Function

    ''' <summary>
    ''' Replaces rc with "RV__" only when neither the paint color nor the exterior color is A-19 or
    ''' A-23. Otherwise rc comes back unchanged. Unlike R85090, it reads the exterior color (QV8),
    ''' not the interior color.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85802(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        'rule contains results
        oRule.SetMainProperties(85801, 0, 0, 46, 0, 0)

        ' A four-way AND in which AndAlso stops reading answers at the first brown or black match.
        Dim VF_ExampleOperands_Reveal_TV_____Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TV_____Mullion4
        'V_ColorFinish_PaintColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_TV_____Mullion4R = Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        'and V_ColorFinish_PaintColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_TV_____Mullion4R = VF_ExampleOperands_Reveal_TV_____Mullion4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        'and V_ColorFinish_ExteriorColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_TV_____Mullion4R = VF_ExampleOperands_Reveal_TV_____Mullion4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
        'and V_ColorFinish_ExteriorColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_TV_____Mullion4R = VF_ExampleOperands_Reveal_TV_____Mullion4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
        ' Example: paint and exterior colors both something other than A-19 or A-23 turns "TV__"
        ' into "RV__".
        If VF_ExampleOperands_Reveal_TV_____Mullion4R Then
            sBomProductValue = "RV__"
            ' This overwrite also discards the "TV__" set by the caller. That is why the caller
            ' runs this before any routine that appends, and why it is logged as modified.
            rc = sBomProductValue

            AddHistoryLogEntryStandardValueRule(85801, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.boMaterials, "RV__")
        End If

        ' Returns either the replacement prefix or rc exactly as received.
        Return rc

    End Function

    ''' <summary>
    ''' Appends a two-letter code taken from the exterior aluminum base color answer, a different
    ''' question from the paint-color answers used by the other color routines. Both rules compare
    ''' that one answer to different strings, so at most one fires. A base color matching neither
    ''' leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85105(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        'rule contains results
        oRule.SetMainProperties(80263, 0, 0, 46, 0, 0)

        ' Rule 80263 matches only the exact text "Commercial Brown (A19)".
        Dim VF_ExampleOperands_Reveal_BR_IG_MullionR As Boolean
        'V_ExampleOperands_Reveal_BR_IG_Mullion
        VF_ExampleOperands_Reveal_BR_IG_MullionR = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.General, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")
        ' Example: "TV__" → "TV__BR".
        If VF_ExampleOperands_Reveal_BR_IG_MullionR Then
            'BR
            sBomProductValue = "BR"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(80263, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "BR")
        End If

        'rule contains results
        oRule.SetMainProperties(67058, 0, 0, 46, 0, 0)

        ' Reads the same base-color answer again and compares it to the white value.
        Dim VF_ExampleOperands_Reveal_WH__Mullion4OR1R As Boolean
        'V_ExampleOperands_Reveal_WH__Mullion4
        VF_ExampleOperands_Reveal_WH__Mullion4OR1R = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.General, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        ' Example: "White #137 (Cream)" gives "TV__" → "TV__WH".
        If VF_ExampleOperands_Reveal_WH__Mullion4OR1R Then
            'WH
            sBomProductValue = "WH"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(67058, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "WH")
        End If

        ' Returns rc with at most one two-letter code added.
        Return rc

    End Function

    ''' <summary>
    ''' Appends BR, BK or VW based on the paint color and exterior color answers. BR and BK are not
    ''' exclusive: paint A-19 with exterior A-23 appends both, e.g. "RV__" → "RV__BRBK". VW needs
    ''' all four checks to fail, so it never joins them.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85106(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        'rule contains results
        oRule.SetMainProperties(85107, 0, 0, 46, 0, 0)

        ' This local shares its name with a flag in the caller but is separate. Rule 85107 is an
        ' OR of paint color and exterior color equal to A-19.
        Dim VF_ExampleOperands_Reveal_TVI__Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TVI__Mullion4
        'V_ColorFinish_PaintColorAnswer is A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_TVI__Mullion4R = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        ' The exterior color is read only when the paint color is not A-19.
        If Not VF_ExampleOperands_Reveal_TVI__Mullion4R Then    'OR
            'V_ColorFinish_ExteriorColorAnswer is A-19 gentek commercial brown
            VF_ExampleOperands_Reveal_TVI__Mullion4R = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        End If
        If VF_ExampleOperands_Reveal_TVI__Mullion4R Then
            'BR
            sBomProductValue = "BR"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85107, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "BR")
        End If

        'rule contains results
        oRule.SetMainProperties(85119, 0, 0, 46, 0, 0)

        ' Rule 85119 is evaluated independently of whether BR was already added.
        Dim VF_ExampleOperands_Reveal_BK__I_Mullion4OR1R As Boolean
        'V_ExampleOperands_Reveal_BK__I_Mullion4
        'V_ColorFinish_PaintColorAnswer is A-23 gentek black
        VF_ExampleOperands_Reveal_BK__I_Mullion4OR1R = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        If Not VF_ExampleOperands_Reveal_BK__I_Mullion4OR1R Then    'OR
            'V_ColorFinish_ExteriorColorAnswer is A-23 gentek black
            VF_ExampleOperands_Reveal_BK__I_Mullion4OR1R = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
        End If
        ' Example: exterior A-23 with another paint color turns "TV__" into "TV__BK".
        If VF_ExampleOperands_Reveal_BK__I_Mullion4OR1R Then
            'BK
            sBomProductValue = "BK"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85119, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "BK")
        End If

        'rule contains results
        oRule.SetMainProperties(88313, 0, 0, 46, 0, 0)

        ' The complement of both OR rules above: every one of the four comparisons must fail.
        Dim VF_ExampleOperands_Reveal_VW__BOT4R As Boolean
        'V_ExampleOperands_Reveal_VW__BOT4
        'V_ColorFinish_PaintColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_VW__BOT4R = Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        'and V_ColorFinish_PaintColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_VW__BOT4R = VF_ExampleOperands_Reveal_VW__BOT4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.General, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        'and V_ColorFinish_ExteriorColorAnswer is not A-19 gentek commercial brown
        VF_ExampleOperands_Reveal_VW__BOT4R = VF_ExampleOperands_Reveal_VW__BOT4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
        'and V_ColorFinish_ExteriorColorAnswer is not A-23 gentek black
        VF_ExampleOperands_Reveal_VW__BOT4R = VF_ExampleOperands_Reveal_VW__BOT4R AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.General, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
        ' Example: after R85802 has set "RV__", no brown or black answer gives "RV__VW".
        If VF_ExampleOperands_Reveal_VW__BOT4R Then
            'VW
            sBomProductValue = "VW"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(88313, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "VW")
        End If

        ' Returns rc with zero, one or two codes appended.
        Return rc

    End Function

    ''' <summary>
    ''' Top-vent builder for every non-VSR product type. It resets rc to "TV__" and runs
    ''' Paint-dependent color routines in the same order as R80261. It then always appends "VSC", at
    ''' most one screen marker, and always "R". Example: a Window whose Paint answer matches none of
    ''' the five listed values and whose screen side is "Left" goes "TV__" → "TV__VSC" → "TV__VSC-"
    ''' → "TV__VSC-R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R80260(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Bill of Materials Lookup Rule
        Dim sBomProductValue As String = String.Empty

        ' Always true and preceded by no SetMainProperties call. It logs under 80259 rather than
        ' the 70026 of the VSR builder, so the history shows which path ran.
        Dim VF_Reveal_TopVentSectionV4R As Boolean
        'F_Reveal_TopVentSection
        VF_Reveal_TopVentSectionV4R = True
        If VF_Reveal_TopVentSectionV4R Then
            sBomProductValue = "TV__"
            ' Overwrites the caller's rc, the same as in R80261.
            rc = sBomProductValue

            AddHistoryLogEntryStandardValueRule(80259, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.boMaterials, "TV__")
        End If

        'rule contains results
        oRule.SetMainProperties(85803, 0, 0, 0, 0, 0)

        ' The first and third Paint tests here are identical, so a painted answer calls R85803 and
        ' then R85103, in that order.
        Dim VF_ExampleOperands_Reveal_TV___Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TV___Mullion4
        'V_ColorFinish_PaintAnswer is Exterior
        VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Exterior"
        If Not VF_ExampleOperands_Reveal_TV___Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Same)
            VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not VF_ExampleOperands_Reveal_TV___Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Different)
            VF_ExampleOperands_Reveal_TV___Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        If VF_ExampleOperands_Reveal_TV___Mullion4R Then
            'R_Reveal_TV_____Mullion
            rc = GetWindowPartIDValue_Case46_R85803(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'rule contains results
        oRule.SetMainProperties(85101, 0, 0, 0, 0, 0)

        ' "No" or "Interior" takes this path, which never runs alongside the other two for a
        ' single Paint answer.
        Dim VF_ExampleOperands_Reveal_TV__I_Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TV__I_Mullion4
        'V_ColorFinish_PaintAnswer is No
        VF_ExampleOperands_Reveal_TV__I_Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "No"
        If Not VF_ExampleOperands_Reveal_TV__I_Mullion4R Then   'OR
            'V_ColorFinish_PaintAnswer is Interior
            VF_ExampleOperands_Reveal_TV__I_Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Interior"
        End If
        ' The result of R85101 becomes the new rc.
        If VF_ExampleOperands_Reveal_TV__I_Mullion4R Then
            'R_Reveal_TV__I__Mullion
            rc = GetWindowPartIDValue_Case46_R85101(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'rule contains results
        oRule.SetMainProperties(85103, 0, 0, 0, 0, 0)

        ' This repeats the rule 85803 condition, so it holds exactly when that one did.
        Dim VF_ExampleOperands_Reveal_TVI__Mullion4R As Boolean
        'V_ExampleOperands_Reveal_TVI__Mullion4
        'V_ColorFinish_PaintAnswer is Exterior
        VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Exterior"
        If Not VF_ExampleOperands_Reveal_TVI__Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Same)
            VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not VF_ExampleOperands_Reveal_TVI__Mullion4R Then    'OR
            'V_ColorFinish_PaintAnswer is Yes (Exterior and Interior Different)
            VF_ExampleOperands_Reveal_TVI__Mullion4R = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.General, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        ' The result of R85103 becomes the new rc.
        If VF_ExampleOperands_Reveal_TVI__Mullion4R Then
            'R_Reveal_TV_I_Mullion
            rc = GetWindowPartIDValue_Case46_R85103(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Always true, so "VSC" follows whatever the three color calls returned. No
        ' SetMainProperties call precedes it, so it logs under its own id 85786.
        Dim VF_MullionVSC_FF3_QF0_LineField_QR_CPR As Boolean
        'F_MullionVSC_FF3_QF0_LineField_QR_CP
        VF_MullionVSC_FF3_QF0_LineField_QR_CPR = True
        If VF_MullionVSC_FF3_QF0_LineField_QR_CPR Then
            'VSC
            sBomProductValue = "VSC"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85786, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "VSC")
        End If

        'rule contains results
        oRule.SetMainProperties(87045, 0, 0, 46, 0, 0)

        ' "-" is added when any of three alternatives holds: base type Window with a screen side
        ' other than Right; SlidingScreenWindow with One Sliding Screen on the Left; or AssemblyID
        ' 24 with SlidingScreenWindow and Two Sliding Screens. These tests use iBasePType, not the
        ' iPType used by the branching rule.
        Dim VF_Mullion_VSC_FF_Screen_VSR_LR As Boolean
        'F_Mullion_VSC_FF_Screen_VSR_L
        'G_Presentation_Window and V_ScreenSideAnswer is not Right
        VF_Mullion_VSC_FF_Screen_VSR_LR = winProps.iBasePType = ProductTypes.Window AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) <> "Right"
        ' Reached only when the Window alternative failed. The AndAlso chain across two statements
        ' reads the side answer only if the type and option already matched.
        If Not VF_Mullion_VSC_FF_Screen_VSR_LR Then    'OR
            'G_ProductType_Mullion_SingleSlidingScreen_Window and V_ScreenOptionAnswer is One Sliding Screen
            VF_Mullion_VSC_FF_Screen_VSR_LR = winProps.iBasePType = ProductTypes.SlidingScreenWindow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.General, "Screen", "Screen Option")) = "One Sliding Screen"
            'and V_ScreenSideAnswer is Left
            VF_Mullion_VSC_FF_Screen_VSR_LR = VF_Mullion_VSC_FF_Screen_VSR_LR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Left"
        End If
        ' AssemblyID is compared first, so the screen option answer is read only for assembly 24
        ' sliding-screen windows.
        If Not VF_Mullion_VSC_FF_Screen_VSR_LR Then    'OR
            'P_Product_BOM_MullionVSC and V_ScreenOptionAnswer is Two Sliding Screens
            VF_Mullion_VSC_FF_Screen_VSR_LR = AssemblyID = 24 AndAlso winProps.iBasePType = ProductTypes.SlidingScreenWindow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.General, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If
        ' Example: base type Window with side "Left" turns "TV__VSC" into "TV__VSC-".
        If VF_Mullion_VSC_FF_Screen_VSR_LR Then
            sBomProductValue = "-"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(87045, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "-")
        End If

        'rule contains results
        oRule.SetMainProperties(87046, 0, 0, 46, 0, 0)

        ' Mirror of rule 87045, with the side flipped to Right and the two-screen case tied to
        ' AssemblyID 39. As long as Window and SlidingScreenWindow are distinct enum members, "-"
        ' and "Q" are never both appended. A one-screen side that is neither Left nor Right, two
        ' screens with another AssemblyID, or any other base type adds neither marker.
        Dim VF_Mullion_VSC_FF_Screen_VSR_RR As Boolean
        'F_Mullion_VSC_FF_Screen_VSR_R
        'G_Presentation_Window and V_ScreenSideAnswer is Right
        VF_Mullion_VSC_FF_Screen_VSR_RR = winProps.iBasePType = ProductTypes.Window AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Right"
        ' The one-screen alternative is checked only when the Window alternative failed, and it
        ' reads the side only after the option matched.
        If Not VF_Mullion_VSC_FF_Screen_VSR_RR Then    'OR
            'G_ProductType_Mullion_SingleSlidingScreen_Window and V_ScreenOptionAnswer is One Sliding Screen
            VF_Mullion_VSC_FF_Screen_VSR_RR = winProps.iBasePType = ProductTypes.SlidingScreenWindow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.General, "Screen", "Screen Option")) = "One Sliding Screen"
            'and V_ScreenSideAnswer is Right
            VF_Mullion_VSC_FF_Screen_VSR_RR = VF_Mullion_VSC_FF_Screen_VSR_RR AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Right"
        End If
        ' Assembly 39 is the two-screen counterpart of assembly 24 in rule 87045.
        If Not VF_Mullion_VSC_FF_Screen_VSR_RR Then    'OR
            'P_Product_BOM_MullionVSC and V_ScreenOptionAnswer is Two Sliding Screens
            VF_Mullion_VSC_FF_Screen_VSR_RR = AssemblyID = 39 AndAlso winProps.iBasePType = ProductTypes.SlidingScreenWindow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.General, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If
        ' Example: SlidingScreenWindow with Two Sliding Screens and AssemblyID 39 turns "TV__VSC"
        ' into "TV__VSCQ".
        If VF_Mullion_VSC_FF_Screen_VSR_RR Then
            'Q
            sBomProductValue = "Q"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(87046, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "Q")
        End If

        ' Always true, so every ID from this builder ends in "R": "TV__VSC-R", "TV__VSCQR", or
        ' "TV__VSCR" when no screen marker applied.
        Dim VF_Mullion_VSC_FF_QR As Boolean
        'F_Mullion_VSC_FF_Q
        VF_Mullion_VSC_FF_QR = True
        If VF_Mullion_VSC_FF_QR Then
            'R
            sBomProductValue = "R"
            rc += sBomProductValue

            AddHistoryLogEntryStandardValueRule(85789, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appended, BomHistoryTargets.boMaterials, "R")
        End If

        ' Returns the complete ID for the branching rule to pass back up.
        Return rc

    End Function
#End Region

#End Region

End Class
