Imports WeltaRia
Imports WeltaRia.AData
Imports System.Reflection
Imports System.ComponentModel

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Side Instruction Code "

    ''' <summary>
    ''' Builds the slider panel location suffix from the panel sets answer, the series, and the
    ''' complete door answer. It returns "", "E", "I" or "EI".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case903(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp

        ' Every question lookup below is passed this rule object, which carries the window, its
        ' wrapping and its grille app.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim Value As String = String.Empty

        Dim AddLocation As Boolean

        Dim winProps As New WindowInfo_WNAIV903(oWindow)

        ' The rule id set here is the one in force for the lookups that follow. It is also the id
        ' written to the history log for the "E".
        oRule.SetMainProperties(70818, 0, 903, 0, 0, 0)

        AddLocation = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.NONE, "Unit Type", "Slider Panel Sets")) = "Exterior and Interior"

        If AddLocation = False Then
            AddLocation = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.NONE, "Unit Type", "Slider Panel Sets")) = "Exterior Only"
        End If

        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.NONE, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
        End If

        If AddLocation = False Then
            ' Every series other than 1 and 18 gets "E" whatever its panel sets answer is. Series
            ' 1 gets "E" only from the panel sets answer, and series 18 also gets it from a
            ' complete door.
            AddLocation = Not (winProps.iSeriesID = 1)
            AddLocation = AddLocation AndAlso (winProps.iSeriesID <> 18)
        End If

        ' The "E" assigns rc and the "I" below appends to it, so this rule must stay first. If the
        ' order were swapped, the "E" would overwrite the "I".
        If AddLocation = True Then
            Value = "E"
            rc = Value
            AddHistoryLogEntryStandardValueRule(70818, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "E")
        End If
        ' The rule id is switched to 70819 before the "I" lookups, so those evaluations run under
        ' that id.
        oRule.SetMainProperties(70819, 0, 903, 0, 0, 0)
        AddLocation = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.NONE, "Unit Type", "Slider Panel Sets")) = "Exterior and Interior"

        If AddLocation = False Then
            AddLocation = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.NONE, "Unit Type", "Slider Panel Sets")) = "Interior Only"
        End If

        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.NONE, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
        End If

        If AddLocation = False Then
            ' On series 18 a half door adds "I" but no "E", because rule 70818 accepts only the
            ' complete door answer.
            AddLocation = (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.NONE, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)")
        End If

        If AddLocation = True Then
            Value = "I"
            ' The "I" is appended rather than assigned, so an "E" from rule 70818 is kept. Series
            ' 18 with a complete door gives "EI", series 5 with "Interior Only" gives "EI", and
            ' series 1 with "Interior Only" gives "I".
            rc &= Value
            AddHistoryLogEntryStandardValueRule(70819, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "I")
        End If

        ' Returns an empty string when neither rule matches, for example series 1 with neither
        ' panel sets answer.
        Return rc

    End Function
    ''' <summary>
    ''' Builds the point of sale suffix, but only for the listed assembly IDs. The sub-rule receives
    ''' the window properties and the lookup attributes built here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp

        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim AddLocation As Boolean

        Dim winProps As New WindowInfo_WNAIV829(oWindow)

        ' The attributes built from the source window and assembly are used later by the custom
        ' conditions and by the other assembly code lookups.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Only assembly IDs 130 to 132 and 169 to 175 get a suffix. Any other ID returns an empty
        ' string and writes no history entry.
        AddLocation = AssemblyID = 172
        If AddLocation = False Then
            AddLocation = AssemblyID = 174
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 132
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 171
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 173
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 175
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 130
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 169
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 131
        End If
        If AddLocation = False Then
            AddLocation = AssemblyID = 170
        End If

        If AddLocation = True Then
            ' The sub-rule starts from an empty rc and builds the whole suffix, and its return
            ' value is the result.
            rc = GetWindowInstructionValue_Case829_R72289(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Every FIXED rule in this function replaces rc instead of appending to it, so when several
    ''' rules match, the last one wins. For example, series 4 with a Round Top door first gets "R"
    ''' and then ends with "D".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72289(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        'Series 1 - EN, Carlisle
        'Series 18 - EN, Carlisle
        'Series 5 - Doublewide
        'Series 21 - Doublewide
        'Write a suffix value depending on the following dependency:
        Dim Value As String = String.Empty
        oRule.SetMainProperties(69151, 0, 829, 0, 0, 0)

        ' The branding letter is chosen first: "S" for Standard, Oreana or Classic on series 5 and
        ' 21, and "O" or "N" on series 5, 6 and 21. Later rules can replace it.
        Dim AddLocation As Boolean = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Standard")
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Oreana")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Classic")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Standard")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Oreana")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Classic")
        End If
        If AddLocation = True Then
            Value = "S"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69151, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "S")
        End If

        'Series 5 and 6 - Omega
        'Series 21 - Omega
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(69156, 0, 829, 0, 0, 0)
        ' This check covers only series 5 and 21. Series 6 with the Omega answer is handled by
        ' rule 70867 below.
        AddLocation = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Omega")
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Omega")
        End If
        If AddLocation = True Then
            Value = "O"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69156, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "O")
        End If

        'Series 6 
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(70867, 0, 829, 0, 0, 0)
        AddLocation = (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Omega")
        If AddLocation = True Then
            Value = "O"
            rc = Value
            AddHistoryLogEntryStandardValueRule(70867, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "O")
        End If

        'Series 5 - Nuance
        'Series 21 - Nuance
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(69157, 0, 829, 0, 0, 0)
        AddLocation = (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Nuance")
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Nuance")
        End If
        If AddLocation = True Then
            Value = "N"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69157, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "N")
        End If

        'Series 6 
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(69155, 0, 829, 0, 0, 0)
        AddLocation = (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Nuance")
        If AddLocation = True Then
            Value = "N"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69155, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "N")
        End If

        'Series 4 - Garden
        'Series 22 - Garden
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 4)
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 22)
        End If
        ' This rule makes no SetMainProperties call because it evaluates no question. The id 69152
        ' is only passed to the history log. Rules 69153 and 69154 below work the same way.
        If AddLocation = True Then
            Value = "R"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69152, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "R")
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Item
        'Series 4 - Garden
        'Series 22 - Garden
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(73091, 0, 829, 0, 0, 0)
        ' For series 4 and 22, Cambered Top and Round Top doors replace the "R" from the rule
        ' above with "D". Other door models keep "R".
        AddLocation = (winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Garden_DoorModelAnswer, RuleSections.NONE, "Garden", "Door Model")) = "Cambered Top")
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Garden_DoorModelAnswer, RuleSections.NONE, "Garden", "Door Model")) = "Round Top")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Garden_DoorModelAnswer, RuleSections.NONE, "Garden", "Door Model")) = "Cambered Top")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV4_Garden_DoorModelAnswer, RuleSections.NONE, "Garden", "Door Model")) = "Round Top")
        End If
        If AddLocation = True Then
            Value = "D"
            rc = Value
            AddHistoryLogEntryStandardValueRule(73091, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "D")
        End If

        'Series 1 - EN
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 1)
        ' Series 1 always ends this part with "T" and series 18 with "L", because none of the
        ' earlier rules match those series.
        If AddLocation = True Then
            Value = "T"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "T")
        End If

        'Series 18 - Carlisle
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 18)
        If AddLocation = True Then
            Value = "L"
            rc = Value
            AddHistoryLogEntryStandardValueRule(69154, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "L")
        End If

        'Series 6 -Standard
        'Series 2 - Beauty Line
        'Series 19 - Beauty Line
        'Series 23 - SuperSash - Bronze
        'Series 24 - SuperSash - White
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(70868, 0, 829, 0, 0, 0)
        AddLocation = (winProps.iSeriesID = 2)
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 19)
        End If
        If AddLocation = False Then
            ' Series 2, 19, 23 and 24 get "B" for any branding, while series 6 gets it only with
            ' the Standard answer. Because this rule runs after the branding rules, "B" replaces
            ' their letter.
            AddLocation = (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.NONE, "Unit Type", "Product Branding")) = "Standard")
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 23)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 24)
        End If
        If AddLocation = True Then
            Value = "B"
            rc = Value
            AddHistoryLogEntryStandardValueRule(70868, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FIXED, BomHistoryTargets.Suffix, "B")
        End If

        'Add SM-23 Add suffix for Other Attribute Mark Platform (addatt.dll) - Window Number for Special Make Items - CUSTOM
        'Write a suffix value depending on the following dependency:
        'Format Data Value into Text
        AddLocation = (winProps.DV5_CallWidthValue < 0)
        ' "CUS" is appended when either call size is negative. Zero counts as neither negative nor
        ' positive, so width 0 with height 80 adds nothing here or in the size block below.
        If AddLocation = False Then
            AddLocation = (winProps.DV6_CallHeightValue < 0)
        End If
        If AddLocation = True Then
            Value = ("CUS").ToString
            rc &= Value
            AddHistoryLogEntryStandardValueRule(69158, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "CUS")
        End If

        'Add SM-24 Add Width Size for Slider Other Attribute Mark Platform (addatt.dll) - Window Number for Special Make Items
        'Write a suffix value depending on the following dependency:
        'Format Data Value into Text
        AddLocation = (winProps.DV5_CallWidthValue > 0)
        ' Both sizes must be positive before the sash codes are added. Width 36 with height -1
        ' appends "CUS" above and skips the sash codes.
        AddLocation = AddLocation AndAlso (winProps.DV6_CallHeightValue > 0)
        If AddLocation = True Then
            ' rc is passed ByVal, so the appended codes reach the caller only through this
            ' assignment. The same holds for every sub-rule call in this function.
            rc = GetWindowInstructionValue_Case829_R72302(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Series 1 - EN
        'Series 18 - Carlisle
        'Write a code value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 1)
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 18)
        End If
        If AddLocation = True Then
            ' The series sub-rules run after the letter and size parts, so they receive rc with
            ' those parts already in it.
            rc = GetWindowInstructionValue_Case829_R69207(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Series 6 - Standard
        'Series 4 - Garden
        'Series 5 - Doublewide
        'Series 2 - Beauty Line
        'Series 19 - Beauty Line
        'Series 22 - Garden
        'Series 21 - Oreana
        'Series 23 - SuperSash - Bronze
        'Series 24 - SuperSash - White
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 6)
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 4)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 5)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 2)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 19)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 22)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 21)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 23)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 24)
        End If
        If AddLocation = True Then
            ' This series list and the series 1 and 18 list above share no value. So for a given
            ' iSeriesID, only one of the two branches is taken.
            rc = GetWindowInstructionValue_Case829_R69160(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Item
        'Base Product Type - Slide Patio / Lift & Slide
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iBasePType = 27)
        If AddLocation = True Then
            ' Each of these product type branches receives rc as it stands after the series
            ' sub-rules, and returns the new value.
            rc = GetWindowInstructionValue_Case829_R72505(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Attribute in Mark Platform
        'Product Type - slidepatio
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iPType = 24)
        If AddLocation = True Then
            rc = GetWindowInstructionValue_Case829_R72275(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Attribute in Mark Platform
        'Product Type - Lift & Slide Door
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iPType = 25)
        If AddLocation = True Then
            rc = GetWindowInstructionValue_Case829_R72276(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Attribute in Mark Platform
        'Product Type - lift & slide with handle
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iPType = 26)
        If AddLocation = True Then
            rc = GetWindowInstructionValue_Case829_R72277(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'Add SM-21 Add suffix for Other Attribute Mark Platform (addatt.dll) - Window Number for Special Make Items - Hardware
        'Write a suffix value depending on the following dependency:
        oRule.SetMainProperties(86273, 0, 829, 0, 0, 0)
        AddLocation = CSRuleVariableValue(oRule, New RuleVariable("QV21_Hardware_LockTypeAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV21_Hardware_LockTypeAnswer, RuleSections.NONE, "Hardware", "Lock Type")) = "Lift & Slide Handle"
        If AddLocation = True Then
            Value = ("-LS").ToString
            rc &= Value
            ' "-LS" is appended after all the series and product type sub-rules have run. When
            ' both match, "-LE+" follows it, so rc ends in "-LS-LE+".
            AddHistoryLogEntryStandardValueRule(86273, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "-LS")
        End If

        'Add a suffix depending on glass type
        oRule.SetMainProperties(86534, 0, 829, 0, 0, 0)
        ' A Glass Type answer of LowE-PLUS adds "-LE+" on its own. The exterior and interior panel
        ' answers count only together with the matching assembly name condition.
        AddLocation = (CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlassTypeAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV15_Glass_GlassTypeAnswer, RuleSections.NONE, "Glass", "Glass Type")) = "LowE-PLUS")
        If AddLocation = False Then
            AddLocation = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV12_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS")
            ' The custom condition is evaluated only when the exterior panel answer matched and
            ' the flag says it has not been set yet. After that, the stored result is reused and
            ' the flag is cleared.
            If AddLocation = True AndAlso winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            ' If the assembly name condition fails, AddLocation is false again, and the interior
            ' panel check below still gets its turn.
            AddLocation = AddLocation AndAlso winProps.CF_DoesAssemblyNameContainExteriorRow

        End If
        If AddLocation = False Then
            AddLocation = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.BOMQuestionVariable, winProps.QV13_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS")
            If AddLocation = True AndAlso winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            AddLocation = AddLocation AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If AddLocation = True Then
            Value = ("-LE+").ToString
            rc &= Value
            AddHistoryLogEntryStandardValueRule(86534, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "-LE+")
        End If

        'Rule Path - Division(ROW) - Other Category(WNA);Instruction - (MI)-Add Suffix for Point of Sale Code - Other Item
        'Series 21 - Oreana
        'Series 22 - Garden
        'Series 23 - SuperSash - Bronze
        'Series 24 - SuperSash - White
        'Write a suffix value depending on the following dependency:
        AddLocation = (winProps.iSeriesID = 21)
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 22)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 23)
        End If
        If AddLocation = False Then
            AddLocation = (winProps.iSeriesID = 24)
        End If

        If AddLocation = True Then
            ' This runs last for series 21 to 24, so it receives rc with any "-LS" and "-LE+"
            ' already appended.
            rc = GetWindowInstructionValue_Case829_R89722(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Appends the slider sash width code and then the height code of the current assembly, and
    ''' logs each append.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72302(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV829, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        'Add the slider sash width and height codes of the current assembly
        Dim Value As String = String.Empty

        ' AddLocation is set True, so both codes are appended whenever this is called. The caller
        ' already requires a positive width and height.
        Dim AddLocation As Boolean = True

        If AddLocation = True Then
            ' The width code is appended before the height code, so the suffix reads rc, then
            ' width code, then height code.
            Value = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width Code")
            rc &= Value
            'instead of having in arguments 'ColumnName, '# , AttributeSuffix' put the name of column after arguments
            AddHistoryLogEntryVirtualFunctionRule(72300, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width Code")

            Value = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height Code")
            rc &= Value
            'instead of having in arguments 'ColumnName, '# , AttributeSuffix' put the name of column after arguments
            AddHistoryLogEntryVirtualFunctionRule(72301, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND, BomHistoryTargets.Suffix, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Height Code")
        End If

        Return rc

    End Function

#End Region

End Class
