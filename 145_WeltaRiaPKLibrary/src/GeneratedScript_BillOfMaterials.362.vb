' Builds a glass description code for the window described by winProps and gaProps by appending
' segments to the incoming string rc in a fixed order. The order is glass width, "X", glass
' height, optional shape codes, a hyphen, glazing and strength letters, a hyphen, an exterior part
' from one of two sibling methods chosen by product type, "-1", and then grille bar, color and
' pattern codes when the grille value allows them. Most blocks first point oRule at a rule ID with
' SetMainProperties, test their condition through CSRuleVariableValue or fields of winProps and
' gaProps, append to rc, and log a history entry with the same rule ID. Lookup blocks also call
' SetLookupProperties before DataAccess.LookupAttribute. Block order is character order in the
' result, so moving a block reorders the code.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


#Region "Generated Window Level Instruction Methods"

    ''' <summary>
    ''' rc holds whatever the caller has built so far and is extended locally; because it is passed
    ''' ByVal, the caller sees the new text only through the return value. For example, take an
    ''' empty rc, width and height instructions yielding "30" and "40", a non-sliding product
    ''' answered "Round Top", "Double Sealed Unit" and "Tempered", and a gaProps.iGAI of 0. The
    ''' result is "30X40RT-DT-", then the exterior part, then "-1".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587_R70376(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV587, ByVal winProps As WindowInfo_WNAIV587, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Glass Width X Glass Height
        Dim sValue As String = String.Empty
        ' Key passed to DataAccess.LookupAttribute; each lookup block overwrites it before use, so
        ' no key carries over from one lookup to the next.
        Dim sLookupValue As String = ""
        ' One flag is shared by every block and each block assigns it before testing it; it starts
        ' as True so the dimension block below always runs.
        Dim bCustomCondition As Boolean = True

        If bCustomCondition Then
            ' Reads the current assembly's "Glass Width" instruction through oAttributes rather
            ' than computing it here; the height call below reads "Glass Height" the same way, so
            ' the result follows whatever those instructions yield at this point.
            sValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc &= sValue
            ' Each history entry receives rc after the append, so the log records the running
            ' string and not just the piece. These first three entries are written without a
            ' SetMainProperties call, so oRule still has the state the caller gave it.
            AddHistoryLogEntryVirtualFunctionRule(48264, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            sValue = "X"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48265, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "X")
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(48266, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
        End If

        ' Shape checks use a case-insensitive substring match, so an answer such as "round top
        ' arch" still yields "RT"; an empty answer is rejected by the IsNullOrEmpty test before
        ' IndexOf runs.
        oRule.SetMainProperties(49183, 0, 587, 0, 0, 0)
        '-a - Round Top
        bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")).IndexOf("Round Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0

        ' Falls back to the sidelite glass-size answer only when the door-panel answer is empty or
        ' lacks the text; if both answers fail, nothing is appended for this shape.
        If Not bCustomCondition Then
            bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If

        If bCustomCondition Then
            sValue = "RT"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(49183, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "RT")
        End If

        '-b - Half Moon
        oRule.SetMainProperties(73189, 0, 587, 0, 0, 0)
        ' Half Moon and Camber Top are tested on their own, not as else branches of Round Top, so
        ' an answer containing two of these phrases appends both codes, for example "RTHM", always
        ' in the order RT, HM, CT.
        bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")).IndexOf("Half Moon", System.StringComparison.InvariantCultureIgnoreCase) >= 0

        If Not bCustomCondition Then
            bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half Moon", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If

        If bCustomCondition Then
            sValue = "HM"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(73189, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "HM")
        End If

        '-c - Camber Top
        oRule.SetMainProperties(73190, 0, 587, 0, 0, 0)
        bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_GlassSizeAnswer, RuleSections.Window, "Door Panel", "Glass Size")).IndexOf("Camber Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0

        If Not bCustomCondition Then
            bCustomCondition = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If

        If bCustomCondition Then
            sValue = "CT"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(73190, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "CT")
        End If

        '- - Add Hyphen
        bCustomCondition = True
        ' Unconditional hyphen that separates the size-and-shape part from the glazing letters.
        If bCustomCondition Then
            sValue = "-"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48267, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-")
        End If

        '1 - Add Standard Value
        oRule.SetMainProperties(48270, 0, 587, 0, 0, 0)
        'D - Double Sealed Unit
        If (winProps.iPType = ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) <> "Double Sealed Unit") Then
            ' A sliding glass door always fails this door-panel test, so for that product type the
            ' door-panel glazing answer is ignored.
            bCustomCondition = False
        Else
            bCustomCondition = True
        End If

        If Not bCustomCondition Then
            ' Mirror of the test above: any product that is not a sliding glass door fails here.
            ' The sidelite glazing answer therefore counts only for sliding glass doors, and each
            ' product type reads exactly one of the two answers.
            If (winProps.iPType <> ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glazing Method")) <> "Double Sealed Unit") Then
                bCustomCondition = False
            Else
                bCustomCondition = True
            End If
        End If

        ' The answer is compared as a whole string with the literal, unlike the substring shape
        ' checks. One answer cannot equal both "Double Sealed Unit" and "Triple Sealed Unit", so
        ' at most one of "D" and "T" is appended.
        If bCustomCondition Then
            sValue = "D"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48270, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "D")
        End If

        '2 - Add Standard Value
        oRule.SetMainProperties(48272, 0, 587, 0, 0, 0)
        'T - Triple Sealed Unit
        If (winProps.iPType = ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit") Then
            ' Same product-type split as the "D" block: the door-panel answer for other products,
            ' the sidelite answer for sliding glass doors.
            bCustomCondition = False
        Else
            bCustomCondition = True
        End If

        If Not bCustomCondition Then
            If (winProps.iPType <> ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glazing Method")) <> "Triple Sealed Unit") Then
                bCustomCondition = False
            Else
                bCustomCondition = True
            End If
        End If

        ' The Tempered block below also appends "T", so a triple sealed, tempered unit yields
        ' "TT"; only the position tells the two letters apart.
        If bCustomCondition Then
            sValue = "T"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48272, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "T")
        End If

        '4 - Add Standard Value
        oRule.SetMainProperties(48276, 0, 587, 0, 0, 0)
        'T - Tempered
        If (winProps.iPType = ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, winProps.QV7_DoorPanel_StandardGlassStrengthAnswer, RuleSections.Window, "Door Panel", "Standard Glass Strength")) <> "Tempered") Then
            ' Strength letters use the same split: the door-panel strength answer for products
            ' other than sliding glass doors, the sidelite strength answer for sliding glass
            ' doors.
            bCustomCondition = False
        Else
            bCustomCondition = True
        End If

        If Not bCustomCondition Then
            If (winProps.iPType <> ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, winProps.QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glass Strength")) <> "Tempered") Then
                bCustomCondition = False
            Else
                bCustomCondition = True
            End If
        End If

        If bCustomCondition Then
            sValue = "T"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48276, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "T")
        End If

        '5 - Add Standard Value

        oRule.SetMainProperties(48279, 0, 587, 0, 0, 0)
        'L - Laminated
        If (winProps.iPType = ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, winProps.QV7_DoorPanel_StandardGlassStrengthAnswer, RuleSections.Window, "Door Panel", "Standard Glass Strength")) <> "Laminated") Then
            bCustomCondition = False
        Else
            bCustomCondition = True
        End If

        If Not bCustomCondition Then
            ' Sidelite fallback for Laminated, reached only for sliding glass doors, as with
            ' Tempered above.
            If (winProps.iPType <> ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, winProps.QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glass Strength")) <> "Laminated") Then
                bCustomCondition = False
            Else
                bCustomCondition = True
            End If
        End If

        If bCustomCondition Then
            sValue = "L"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48279, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "L")
        End If

        '3 - Add Standard Value
        oRule.SetMainProperties(48277, 0, 587, 0, 0, 0)
        'A - Annealed
        If (winProps.iPType = ProductTypes.pmSlidingGlassDoor) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, winProps.QV7_DoorPanel_StandardGlassStrengthAnswer, RuleSections.Window, "Door Panel", "Standard Glass Strength")) <> "Annealed") Then
            ' Annealed has no sidelite fallback, so a sliding glass door never receives "A". For
            ' other products the door-panel answer can equal at most one of "Tempered",
            ' "Laminated" or "Annealed", so at most one strength letter is appended.
            bCustomCondition = False
        Else
            bCustomCondition = True
        End If

        If bCustomCondition Then
            sValue = "A"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48277, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "A")
        End If

        '- - Add Hyphen
        bCustomCondition = True
        ' Appended even when no glazing or strength letter was added, so the code then contains
        ' "--" at this point.
        If bCustomCondition Then
            sValue = "-"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48280, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-")
        End If

        ' Exterior GAI based on Ext_Standard_Glass_Type
        bCustomCondition = Not (winProps.iPType = ProductTypes.pmSlidingGlassDoor)
        If bCustomCondition Then
            ' The two product-type conditions are complementary, so exactly one sibling method
            ' runs. It receives rc and returns it extended, and the assignment keeps that result.
            ' When it is called, oRule still carries the rule ID set for the Annealed block.
            rc = GetWindowInstructionValue_Case587_R70371(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Exterior GAI For Sliding Doors
        bCustomCondition = (winProps.iPType = ProductTypes.pmSlidingGlassDoor)
        If bCustomCondition Then
            rc = GetWindowInstructionValue_Case587_R70372(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        '-1 - Add Roman Numeral 1
        bCustomCondition = True
        ' Appended for every product, so "-1" always follows the exterior part.
        If bCustomCondition Then
            sValue = "-1"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48283, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-1")
        End If

        '- - Add Hyphen
        bCustomCondition = (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)

        ' A grille value of 0 or 10 skips every grille segment from here on: bar code, color
        ' codes, pattern code and the "X" suffix. In that case the result ends in "-1".
        If bCustomCondition Then
            sValue = "-"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48284, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-")
            'Glass Grill Bar Code GAI

            oRule.SetMainProperties(48285, 0, 587, 0, 0, 0)
            ' The string table number passed to LookupAttribute below matches the second argument
            ' here. The key is the grille value as text, so an iGAI of 3 looks up "3".
            oRule.SetLookupProperties(119, 140, "Glass Grill Bar Code")
            sLookupValue = CStr(gaProps.iGAI)
            sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "140")
            rc &= sValue
            AddHistoryLogEntryLookupTableRule(48285, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Glass Grill Bar Code")

            '- - Add Hyphen
            sValue = "-"
            ' Second hyphen that separates the bar code from the color codes that follow.
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48310, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-")
        End If

        'Glass Grill Base Color Code GAI
        oRule.SetMainProperties(48287, 0, 587, 0, 0, 0)
        ' This block and the exterior-color block below are complementary on the configuration
        ' answer, and so are the second base-color block and the interior-color block. So when the
        ' grille value passes, exactly two color codes are appended with no separator: an
        ' unpainted or unrecognised answer gives base+base, and "Painted Exterior Side Only" gives
        ' exterior+base. "Painted Interior Side Only" gives base+interior, and both two-sided
        ' answers give exterior+interior.
        bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Exterior Side Only") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Interior and Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Exterior And Interior Different Colors") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)

        If bCustomCondition Then
            ' The base color code comes from lookup table 361, keyed by the grille color answer,
            ' which is read with RuleSections.Current rather than Window.
            oRule.SetLookupProperties(314, 361, "Glass Grill Base Color Code")
            sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV14_ga_GrilleColorAnswer, RuleSections.Current, "", "Grille Color"))
            sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "361")
            rc &= sValue
            AddHistoryLogEntryLookupTableRule(48287, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Glass Grill Base Color Code")
        End If

        'Glass Grill Exterior Color Code GAI
        oRule.SetMainProperties(48296, 0, 587, 0, 0, 0)
        ' Any one of the three configurations that paint the exterior enables this block. The
        ' exterior color is taken from the current assembly's "Grill Exterior Color" instruction
        ' rather than from a lookup table.
        bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Exterior Side Only") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)

        If Not bCustomCondition Then
            bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Interior and Exterior") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)
        End If

        If Not bCustomCondition Then
            bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Exterior And Interior Different Colors") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)
        End If

        If bCustomCondition Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Exterior Color")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(48296, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Exterior Color")
        End If

        'Glass Grill Base Color Code GAI
        oRule.SetMainProperties(48300, 0, 587, 0, 0, 0)
        ' Second color slot: this block runs for every configuration except the three that paint
        ' the interior, so it and the interior block below never both append.
        bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Interior Side Only") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Interior and Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) <> "Painted Exterior And Interior Different Colors") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)

        If bCustomCondition Then
            oRule.SetLookupProperties(314, 361, "Glass Grill Base Color Code")
            sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_ga_GrilleColorAnswer", RuleVariableTypes.Answer, gaProps.QV14_ga_GrilleColorAnswer, RuleSections.Current, "", "Grille Color"))
            sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "361")
            rc &= sValue
            AddHistoryLogEntryLookupTableRule(48300, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Glass Grill Base Color Code")
        End If

        'Glass Grill Interior Color Code GAI
        oRule.SetMainProperties(48306, 0, 587, 0, 0, 0)
        ' The interior color comes from the current assembly's "Grill Interior Color" instruction.
        ' It is used for the interior-only answer and for both two-sided answers.
        bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Interior Side Only") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)

        If Not bCustomCondition Then
            bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Interior and Exterior") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)
        End If

        If Not bCustomCondition Then
            bCustomCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV13_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV13_ga_PaintedgrillconfigurationAnswer, RuleSections.Window, "", "Painted grill configuration")) = "Painted Exterior And Interior Different Colors") AndAlso (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)
        End If

        If bCustomCondition Then
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Interior Color")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(48306, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Interior Color")
        End If

        '-  Hyphen
        bCustomCondition = (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10)
        ' The hyphen and pattern code are kept in one block, so the pattern code always has its
        ' separator and neither appears for a grille value of 0 or 10.
        If bCustomCondition Then
            sValue = "-"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48307, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "-")
            oRule.SetMainProperties(48308, 0, 587, 0, 0, 0)
            oRule.SetLookupProperties(315, 362, "Glass Grill Pattern Code")
            ' The pattern lookup is keyed by winProps.iGPI rather than a gaProps value, using
            ' table 362 to match the SetLookupProperties call above.
            sLookupValue = CStr(winProps.iGPI)
            sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "362")
            rc &= sValue
            AddHistoryLogEntryLookupTableRule(48308, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "Glass Grill Pattern Code")
        End If

        ' X - Typical
        bCustomCondition = (gaProps.iGAI <> 0) AndAlso (gaProps.iGAI <> 10) AndAlso (winProps.iGPI <> 11) AndAlso (winProps.iGPI <> 10)

        ' The "X" suffix needs a valid grille value and an iGPI other than 10 and 11; the custom
        ' condition is only consulted once those pass.
        If bCustomCondition Then
            ' The custom condition result is cached on winProps. The first call evaluates
            ' "AcI590Ctypical" and clears the not-set flag, so later calls with the same winProps
            ' reuse the stored value.
            If winProps.CFNotSet_AcI590Ctypical Then
                winProps.CF_AcI590Ctypical = CustomCondition("AcI590Ctypical", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI590Ctypical = False
            End If
            ' The cached result is inverted, so "X" is appended only when the custom condition is
            ' false.
            bCustomCondition = Not winProps.CF_AcI590Ctypical
        End If

        If bCustomCondition Then
            sValue = "X"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(48309, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.String, "X")
        End If

        ' Blocks whose conditions failed add nothing. The shortest possible result is therefore
        ' width, "X", height, "--", the exterior part and "-1".
        Return rc
    End Function

#End Region


End Class
