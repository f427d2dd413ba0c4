' Builds the instruction text for one window under case 846 by running a fixed sequence of rules
' and joining short codes onto one string. Each rule first calls SetMainProperties on a single
' shared BOMRule with its rule number. It then compares one or more answers read through
' CSRuleVariableValue against exact literal strings. When a rule matches, it either appends a code
' inline and logs it with AddHistoryLogEntryStandardValueRule, or hands the running string to a
' per-rule helper whose return value replaces it. The order of the blocks is the order of the
' codes in the result, so moving a block changes the output text.
Imports WeltaRia
Imports WeltaRia.[Interface]
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Window Instructions"
    
#Region "Case 846"


    ''' <summary>Returns the instruction value for a given window</summary>
    Private Function GetWindowInstructionValue_Case846(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Accumulator for the result. It starts empty and only grows by concatenation in the
        ' inline rules. A helper call replaces it wholesale with whatever that helper returns.
        Dim sVal As String = String.Empty

        ' The window, its parent wrapping and its grille app are captured once. They are stored on
        ' EvalInfo below, so every rule evaluates against the same three objects.
        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        ' Both values come straight from the window. If either is Nothing, it is still stored on
        ' EvalInfo unchanged.
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' One BOMRule is reused for every rule in the method rather than created per rule. Its
        ' window, wrapping and grille app stay fixed, while SetMainProperties switches its rule
        ' identity before each test.
        Dim EvalInfo As New BOMRule
        EvalInfo.Window = oWindow 'SET WINDOW INFO
        EvalInfo.Wrapping = oVSAWrapping 'SET WRAPPING INFO
        EvalInfo.GrilleApp = oGrilleApp 'SET GRILLEAPP INFO
        ' Holds the code the current rule appends. It is reassigned before each use, and the same
        ' literal is passed again to the history call.
        Dim sHistoryDescription As String = String.Empty

        'VSIN 
        Dim WindowInfo As New WindowInfo_WNAIV846(oWindow)

        ' The first argument is the rule number, which matches the helper's suffix. Delegated
        ' rules pass 0 in the third position, while the inline rules below pass 846.
        EvalInfo.SetMainProperties(87181, 0, 0, 0, 0, 0)
        ' Series 5, 6 and 21 qualify outright; series 19 and 24 qualify only when the product
        ' branding answer is exactly "Nuance". This is the mirror of the next rule for 19 and 24.
        ' For example, series 24 with "Nuance" gets only this helper, and series 24 with any other
        ' branding gets only the 87186 helper.
        If WindowInfo.iSeriesID = 5 OrElse WindowInfo.iSeriesID = 6 OrElse ((WindowInfo.iSeriesID = 19) AndAlso (CSRuleVariableValue(EvalInfo, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Attribute, WindowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance")) OrElse WindowInfo.iSeriesID = 21 OrElse ((WindowInfo.iSeriesID = 24) AndAlso (CSRuleVariableValue(EvalInfo, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Attribute, WindowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Nuance")) Then
            ' The helper receives the current string and returns the new one. Any text already in
            ' sVal survives only if the helper keeps it.
            sVal = GetWindowInstructionValue_Case846_R87181(AssemblyID, InstructionID, sVal, EvalInfo, WindowInfo)
        End If

        'LA Jamb Extender
        EvalInfo.SetMainProperties(87186, 0, 0, 0, 0, 0)
        ' Series 1, 2, 4, 13, 14, 16, 18, 20, 22 and 23 qualify outright, and 19 and 24 qualify
        ' when branding is not "Nuance". A series in neither list, such as 3, runs neither helper.
        ' It goes straight on to the lock color rules.
        If WindowInfo.iSeriesID = 1 OrElse WindowInfo.iSeriesID = 2 OrElse ((WindowInfo.iSeriesID = 19) AndAlso (CSRuleVariableValue(EvalInfo, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Attribute, WindowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) <> "Nuance")) OrElse WindowInfo.iSeriesID = 18 OrElse WindowInfo.iSeriesID = 4 OrElse WindowInfo.iSeriesID = 14 OrElse WindowInfo.iSeriesID = 13 OrElse WindowInfo.iSeriesID = 20 OrElse WindowInfo.iSeriesID = 16 OrElse WindowInfo.iSeriesID = 23 OrElse ((WindowInfo.iSeriesID = 24) AndAlso (CSRuleVariableValue(EvalInfo, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Attribute, WindowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) <> "Nuance")) OrElse WindowInfo.iSeriesID = 22 Then
            sVal = GetWindowInstructionValue_Case846_R87186(AssemblyID, InstructionID, sVal, EvalInfo, WindowInfo)
        End If

        'AHT fin
        'LA
        EvalInfo.SetMainProperties(89254, 0, 846, 0, 0, 0)
        ' Not applies to the first comparison as a whole, so the test reads "lock color is none of
        ' the seven Contemporary values". The same seven values appear in the next rule with
        ' OrElse. For a given lock answer, exactly one of "MOR-" or "MOR9900-" is appended.
        If Not CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Black Ext White Int" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Brown Ext White Int" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Oil Rubbed Bronze" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Satin Nickle" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Cream Ext Cream Int" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) <> "Contemporary Black Ext Black Int" Then
            ' The code is appended first, and then the full updated string is logged together with
            ' the appended fragment. Swapping these steps would log the string without the new
            ' code.
            sHistoryDescription = "MOR-"
            sVal = sVal & sHistoryDescription
            ' The rule number here must match the one given to SetMainProperties above, so the
            ' history entry is attributed to the rule that fired.
            AddHistoryLogEntryStandardValueRule(89254, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "MOR-")
        End If

        'LA
        EvalInfo.SetMainProperties(89252, 0, 846, 0, 0, 0)
        ' Comparisons are exact string matches, so answer text must agree character for character.
        ' "Contemporary Satin Nickle" is matched as written and is a different value from "Satin
        ' Nickel". Example: "Contemporary Black Ext White Int" fails the previous rule and passes
        ' this one, appending "MOR9900-".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext Black Int" Then
            sHistoryDescription = "MOR9900-"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(89252, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "MOR9900-")
        End If

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69946, 0, 846, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this is three "color plus Color Match" pairs OR
        ' nine lock colors on their own. Example: lock "Euro White Ext White Int" appends "VW"
        ' whatever the base colors are. A base color of "White #141" with lock "Brass" does not
        ' append it.
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "White ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" Then
            sHistoryDescription = "VW"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69946, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "VW")
        End If

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69947, 0, 846, 0, 0, 0)
        ' Same shape as the previous rule for the cream colors. There are two "cream color plus
        ' Color Match" pairs, each requiring lock "Color Match", OR three cream lock colors on
        ' their own, appending "VC".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Cream Ext Cream Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" Then
            sHistoryDescription = "VC"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69947, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "VC")
        End If


        'String - 1/2" String Color LA 693.1150"
        'AHT fin

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69948, 0, 846, 0, 0, 0)
        ' Only the lock color is consulted here, with no base color condition. "Brass" and "Euro
        ' Brass Plated" both append "BR".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brass" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brass Plated" Then
            sHistoryDescription = "BR"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69948, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "BR")
        End If

        'LA
        EvalInfo.SetMainProperties(89256, 0, 846, 0, 0, 0)
        ' Matches the three black-exterior, black-interior lock colors and appends "BK". "BK" can
        ' also come from rule 69956 further down, which covers black-exterior, white-interior
        ' locks.
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext Black Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext Black Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Black Ext Black Int" Then
            sHistoryDescription = "BK"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(89256, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "BK")
        End If

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69949, 0, 846, 0, 0, 0)
        ' "Brushed Chrome" and "Euro Brushed Chrome" append "BC". Contemporary lock colors have no
        ' chrome value in this rule.
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brushed Chrome" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brushed Chrome" Then
            sHistoryDescription = "BC"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69949, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "BC")
        End If

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69950, 0, 846, 0, 0, 0)
        ' Example trace for a window in series 3 with lock "Contemporary Oil Rubbed Bronze", no
        ' keylock and no listed base color. Rule 89252 gives "MOR9900-", this rule appends "ORB",
        ' and the unconditional block appends "-PHK-". The result is "MOR9900-ORB-PHK-".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Oil Rubbed Bronze" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze" Then
            sHistoryDescription = "ORB"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69950, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "ORB")
        End If

        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69951, 0, 846, 0, 0, 0)
        ' Both spellings appear in this list: "Satin Nickel" and the "Nickle" forms. Each matches
        ' only an answer spelled exactly the same way, and any match appends "SC".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Satin Nickel" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Satin Nickle" Then
            sHistoryDescription = "SC"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69951, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "SC")
        End If

        '''''''Flexstrap/coiled spring 340/341
        If True Then
            sHistoryDescription = "-PHK-"
            sVal = sVal & sHistoryDescription
            ' EvalInfo still carries rule 69951 at this point, but nothing here depends on it. The
            ' history entry uses the literal 69952.
            AddHistoryLogEntryStandardValueRule(69952, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "-PHK-")
        End If


        'Hardware, Partition Hardware
        EvalInfo.SetMainProperties(69953, 0, 846, 0, 0, 0)
        ' Assemblies 175 and 173 are excluded before the keylock answer is read, because AndAlso
        ' short-circuits. For those two assemblies, "KY" is never appended even with a keylock.
        If (AssemblyID <> 175 AndAlso AssemblyID <> 173) AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV8_Hardware_KeyedOptionAnswer", RuleVariableTypes.Attribute, WindowInfo.QV8_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" Then
            sHistoryDescription = "KY"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69953, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "KY")
        End If

        'LA  
        EvalInfo.SetMainProperties(89260, 0, 0, 0, 0, 0)
        ' This rule checks the keylock answer without excluding any assembly. For assembly 173
        ' with a keylock, "KY" is skipped above, but this helper still runs.
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV8_Hardware_KeyedOptionAnswer", RuleVariableTypes.Attribute, WindowInfo.QV8_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" Then
            ' Same contract as the other helpers: the returned string replaces sVal, and the two
            ' brown and black rules below then append to that returned value.
            sVal = GetWindowInstructionValue_Case846_R89260(AssemblyID, InstructionID, sVal, EvalInfo, WindowInfo)
        End If

        'VSAO
        'String - 1/2" String Color
        EvalInfo.SetMainProperties(69955, 0, 846, 0, 0, 0)
        ' Parsed as (Commercial Brown (A19) exterior AND Color Match lock AND keylock) OR any of
        ' three brown-exterior, white-interior lock colors. Example: lock "Brown Ext White Int" in
        ' series 3 without a keylock builds "MOR-", then "VW", then "-PHK-", then "BR", giving
        ' "MOR-VW-PHK-BR".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV8_Hardware_KeyedOptionAnswer", RuleVariableTypes.Attribute, WindowInfo.QV8_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" Then
            sHistoryDescription = "BR"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69955, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "BR")
        End If

        'VSAI
        EvalInfo.SetMainProperties(69956, 0, 846, 0, 0, 0)
        ' Same shape as the brown rule. A Black (A23) exterior with a Color Match lock and a
        ' keylock, OR any of three black-exterior, white-interior lock colors, appends "BK" here,
        ' after "-PHK-".
        If CSRuleVariableValue(EvalInfo, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(EvalInfo, New RuleVariable("QV8_Hardware_KeyedOptionAnswer", RuleVariableTypes.Attribute, WindowInfo.QV8_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(EvalInfo, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.Attribute, WindowInfo.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Black Ext White Int" Then
            sHistoryDescription = "BK"
            sVal = sVal & sHistoryDescription
            AddHistoryLogEntryStandardValueRule(69956, sVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FreeformAppend, BomHistoryTargets.Instruction, "BK")
        End If

        ' The result is the concatenation of every matched code in block order, possibly reshaped
        ' by the helpers. Because of the unconditional block, it contains "-PHK-" unless rule
        ' 89260's helper removes it.
        Return sVal
    End Function

#End Region
#End Region

End Class
