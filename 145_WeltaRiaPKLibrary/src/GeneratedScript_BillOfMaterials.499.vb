Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends paint and interior colour letters to rc. It adds "B", "K", "BK" or "W",
    ''' depending on whether either answer is brown, black or neither.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85058(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strRC As String = String.Empty

        'Part ID 85059

        oRule.SetMainProperties(85059, 0, 0, 193, 0, 0)

        ' oRule is shared by every check and keeps the last part ID set. Keep each
        ' SetMainProperties call paired with its own test when adding or reordering checks.
        ' "B" and the "K" below are tested separately, so brown paint with a black interior
        ' appends both and gives "BK".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) Then

            'Return the associated value 
            strRC = "B"

            'Add to the return code and update the history
            rc &= strRC
            ' The history gets rc after the append, so each entry records the code built so
            ' far, with the added suffix passed separately.
            AddHistoryLogEntryStandardValueRule(85059, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "B")

        End If

        'Part ID 85060

        oRule.SetMainProperties(85060, 0, 0, 193, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-23 gentek black")) Then

            'Return the associated value
            strRC = "K"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(85060, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "K")

        End If

        'Part ID 88299

        oRule.SetMainProperties(88299, 0, 0, 193, 0, 0)

        ' "W" needs all four answers to be neither brown nor black, so it never joins "B" or
        ' "K". Exactly one of these outcomes holds: "W" alone, or at least one of "B" and "K".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV19_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-23 gentek black") Then

            'Return the associated value 
            strRC = "W"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(88299, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "W")

        End If

        'Return the return code
        Return rc

    End Function

    ''' <summary>
    ''' The two branch conditions are complements, so exactly one branch runs. Both branches
    ''' start rc afresh with "TV__", so any code passed in as rc is discarded.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R70033(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Branch 1
        If winProps.iPType = 26 Then rc = GetWindowPartIDValue_Case193_R80247(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        'Branch 2
        If winProps.iPType <> 26 Then rc = GetWindowPartIDValue_Case193_R80248(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        'Return the return code
        Return rc

    End Function

    ''' <summary>
    ''' Builds the code for product type 26. It starts with "TV__", may replace that with
    ''' "RV__", then adds a colour suffix and an assembly suffix.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R80247(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strRC As String = String.Empty

        'Part ID 80246

        If True Then

            'Return the associated value
            strRC = "TV__"

            'Add to the return code and update the history
            rc = strRC
            ' rc is reset to "TV__" whatever was passed in. Every later step in this routine
            ' appends to it or replaces it.
            AddHistoryLogEntryStandardValueRule(80246, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Inited, BomHistoryTargets.Part, "TV__")

        End If

        'Part ID 85806

        'Part section 85805

        oRule.SetMainProperties(85806, 0, 0, 0, 0, 0)

        ' GetWindowPartIDValue_Case193_R85806 assigns rc instead of appending to it, so it
        ' must run before the 85063 suffix checks below. If it ran after them, it would wipe
        ' out the "VW" already added and leave plain "RV__".
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            'Pass part ID 85806

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85806(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85062

        oRule.SetMainProperties(85062, 0, 0, 0, 0, 0)

        ' "No" and "Interior" never overlap the three answers tested above and below, so only
        ' one colour path applies. Any other Paint answer, including an empty one, adds no
        ' colour, and rc stays "TV__" before the assembly suffix.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" Then

            'Pass part ID 85062

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85062(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85063

        oRule.SetMainProperties(85063, 0, 0, 0, 0, 0)

        ' This tests the same three Paint answers as the 85806 check above, so both paths run
        ' or neither does. For example, Paint "Exterior" with no brown or black colour gives
        ' "RV__" and then "RV__VW".
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            'Pass part ID 85063

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85063(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85795
        If AssemblyID = 24 Then

            'Return the associated value
            strRC = "VSC-L"

            'Add to the return code and update the history
            rc &= strRC
            ' These assembly suffixes are the only tail in this branch. An assembly other than
            ' 24 or 39 ends with the colour suffix alone, for example "TV__BR". No rule
            ' variable is read here, so oRule is not set.
            AddHistoryLogEntryStandardValueRule(85795, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "VSC-L")

        End If

        'Part ID 85813
        If AssemblyID = 39 Then

            'Return the associated value
            strRC = "VSCQL"

            'Add to the return code and update the history
            rc &= strRC
            ' For example, Paint "No", base colour "Commercial Brown (A19)" and assembly 39
            ' give "TV__BRVSCQL".
            AddHistoryLogEntryStandardValueRule(85813, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "VSCQL")

        End If

        'Return the return code
        Return rc

    End Function

    ''' <summary>
    ''' Replaces rc with "RV__" for painted exteriors in colours other than brown or black.
    ''' Otherwise it returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85806(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Part section 85805

        Dim strRC As String = String.Empty

        'Part ID 85805

        oRule.SetMainProperties(85805, 0, 0, 193, 0, 0)

        ' "RV__" is used only when none of the four answers is brown or black. With brown or
        ' black, rc keeps "TV__" and then gets "BR" or "BK" from the 85063 checks, for example
        ' "TV__BR".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then

            'Return the associated value
            strRC = "RV__"

            'Add to the return code and update the history
            rc = strRC
            ' This is an Inited entry because rc is replaced here, not extended. Keep Inited
            ' for assignments and Added for appends so the history matches how the code was
            ' built.
            AddHistoryLogEntryStandardValueRule(85805, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Inited, BomHistoryTargets.Part, "RV__")

        End If

        'Return the return code
        Return rc

    End Function

    ''' <summary>
    ''' Adds the colour suffix for unpainted or interior-only paint, based on the exterior
    ''' aluminium base colour.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85062(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strRC As String = String.Empty

        'Part ID 80249

        oRule.SetMainProperties(80249, 0, 0, 193, 0, 0)

        ' The base colour answer can equal only one of "Commercial Brown (A19)" and "White
        ' #137 (Cream)", so at most one of "BR" and "WH" is added. Any other base colour adds
        ' nothing.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Variable, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" Then

            'Return the associated value
            strRC = "BR"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(80249, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "BR")

        End If

        'Part ID 80262

        oRule.SetMainProperties(80262, 0, 0, 193, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Variable, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" Then

            'Return the associated value
            strRC = "WH"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(80262, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "WH")

        End If

        'Return the return code
        Return rc

    End Function

    ''' <summary>
    ''' Adds the colour suffix for painted exteriors. It checks both the exterior colour and the
    ''' paint colour, so either one being brown or black counts.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85063(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strRC As String = String.Empty

        'Part ID 85064

        oRule.SetMainProperties(85064, 0, 0, 193, 0, 0)

        ' "BR" and the "BK" below are independent tests. A brown exterior with black paint
        ' appends both, giving "BRBK".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") Then

            'Return the associated value
            strRC = "BR"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(85064, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "BR")

        End If

        'Part ID 85120

        oRule.SetMainProperties(85120, 0, 0, 193, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black") Then

            'Return the associated value
            strRC = "BK"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(85120, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "BK")

        End If

        'Part ID 88301

        oRule.SetMainProperties(88301, 0, 0, 193, 0, 0)

        ' "VW" needs all four answers to be neither brown nor black, so it never joins "BR" or
        ' "BK".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Variable, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Variable, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then

            'Return the associated value
            strRC = "VW"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(88301, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "VW")

        End If

        'Return the return code
        Return rc

    End Function


    ''' <summary>
    ''' Builds the code for every product type other than 26. The result is "TV__", then the
    ''' paint path, then "VSC", an optional screen character and a closing "L".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R80248(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC193, _
                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim strRC As String = String.Empty

        'Part ID 67050

        If True Then

            'Return the associated value
            strRC = "TV__"

            'Add to the return code and update the history
            rc = strRC
            ' rc is reset to "TV__" whatever was passed in. It is logged under part 67050,
            ' while the iPType 26 branch logs the same value under 80246.
            AddHistoryLogEntryStandardValueRule(67050, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Inited, BomHistoryTargets.Part, "TV__")

        End If

        'Part ID 85807

        'Part section 85805

        oRule.SetMainProperties(85807, 0, 0, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            'Pass part ID 85807

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85807(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85066

        oRule.SetMainProperties(85066, 0, 0, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" Then

            'Pass part ID 85066

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85066(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85067

        oRule.SetMainProperties(85067, 0, 0, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Variable, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            'Pass part ID 85067

            'Set the rule branch for the next rule, add header and footer entries if necessary, and call the routine.
            'Here, "rc" is the part ID string up to the current point
            rc = GetWindowPartIDValue_Case193_R85067(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'Part ID 85769

        If True Then

            'Return the associated value
            strRC = "VSC"

            'Add to the return code and update the history
            rc &= strRC
            ' "VSC" always comes before the screen character and "L" always comes after it, so
            ' these three steps form the tail in order. An SGD with screen side "Right" ends
            ' "VSC-L", and with side "Left" it ends "VSCQL".
            AddHistoryLogEntryStandardValueRule(85769, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "VSC")

        End If

        'Part ID 87041

        oRule.SetMainProperties(87041, 0, 0, 193, 0, 0)

        ' The "-" test and the "Q" test below never both pass. SGD and BayBowBoxBow exclude
        ' each other, and "One Sliding Screen" excludes "Two Sliding Screens". Any screen side
        ' other than "Left", including an empty answer, takes "-".
        If (winProps.iBasePType = ProductTypes.SGD AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Variable, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.ColorFinish, "Screen", "Screen Side")) <> "Left") _
            OrElse (winProps.iBasePType = ProductTypes.BayBowBoxBow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Variable, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.ColorFinish, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Variable, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.ColorFinish, "Screen", "Screen Side")) <> "Left") _
            OrElse (AssemblyID = 39 AndAlso winProps.iBasePType = ProductTypes.BayBowBoxBow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Variable, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.ColorFinish, "Screen", "Screen Option")) = "Two Sliding Screens") Then

            'Return the associated value
            strRC = "-"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(87041, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "-")

        End If

        'Part ID 87042

        oRule.SetMainProperties(87042, 0, 0, 193, 0, 0)

        ' With two sliding screens, assembly 24 gets "Q" and assembly 39 gets "-" from the
        ' test above. Other assemblies with two screens, and product types other than SGD and
        ' BayBowBoxBow, get no screen character.
        If (winProps.iBasePType = ProductTypes.SGD AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Variable, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.ColorFinish, "Screen", "Screen Side")) = "Left") _
            OrElse (winProps.iBasePType = ProductTypes.BayBowBoxBow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Variable, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.ColorFinish, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Variable, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.ColorFinish, "Screen", "Screen Side")) = "Left") _
            OrElse (AssemblyID = 24 AndAlso winProps.iBasePType = ProductTypes.BayBowBoxBow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Variable, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.ColorFinish, "Screen", "Screen Option")) = "Two Sliding Screens") Then

            'Return the associated value
            strRC = "Q"

            'Add to the return code and update the history
            rc &= strRC
            AddHistoryLogEntryStandardValueRule(87042, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "Q")

        End If

        'Part ID 85773

        If True Then

            'Return the associated value
            strRC = "L"

            'Add to the return code and update the history
            rc &= strRC
            ' This is added unconditionally, so the code from this branch always ends in "L".
            AddHistoryLogEntryStandardValueRule(85773, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part, "L")

        End If

        'Return the return code
        Return rc

    End Function

End Class
