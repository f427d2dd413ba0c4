' Computes bill-of-materials instruction values for windows by running numbered rules, in order,
' over a window's question answers and product data. Each rule method passes a running result
' string (rc or sValue) through its rules. Assign rules replace the value. Add rules parse it as a
' Single and add a constant. Each rule that fires writes a history entry with its id and the
' resulting value. Before question variables are read through CSRuleVariableValue,
' SetMainProperties gives the shared BOMRule the current rule id, so order matters and later
' matches overwrite earlier ones. Case1085 dispatches on product type to rule-group methods, and
' these dispatch on the door answer to leaf methods such as R84234.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Window Instruction"
    ''' <summary>
    ''' Returns an instruction value built in two phases. First, three Assign rules pick a base: 203
    ''' by default, 240 for an embossed or flat door model, and 600 for triple sealed glazing, with
    ''' the last match winning. Then up to three Add rules add 180, 120 or 360 when the grille
    ''' application id is 6 or 7. Example: flat door, no triple glazing, iGAI 7, iGPI 20 and spacer
    ''' bar Yes gives 240, then 420, then 780.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1021_R76332(ByVal AssemblyID As Integer,
                                                               ByVal InstructionID As Integer,
                                                               ByVal rc As String,
                                                               ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                                                               ByVal gaProps As GrilleAppInfo_WNAIV1021,
                                                               ByVal winProps As WindowInfo_WNAIV1021,
                                                               ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTempValue As String = String.Empty
        ' Reused by every Add rule; each one reparses rc into it, so nothing accumulates outside
        ' rc between rules.
        Dim dblRuleReturnValue As Single = 0
        Dim dblStandardValue As Single = 0
        ' Starting at True makes rule 76324 unconditional, so rc always holds 203 or a later value
        ' before the Add rules run, and the incoming rc is discarded.
        Dim bCondition As Boolean = True
        If bCondition Then
            sTempValue = "203"
            rc = sTempValue
            ' Logged under 76324, the default value, before any answer has been tested.
            AddHistoryLogEntryStandardValueRule(76324, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "203")
        End If

        oRule.SetMainProperties(76326, 0, 1021, 0, 0, 0)
        ' Embossed and Flat are tested as separate alternatives; the second comparison runs only
        ' when the first failed.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat"
        End If
        If bCondition Then 'When the window is an embossed or flat door.
            sTempValue = "240"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(76326, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "240")
        End If

        oRule.SetMainProperties(76327, 0, 1021, 0, 0, 0)
        ' Evaluated after the door-model rule, so a triple sealed unit replaces 240 or 203 with
        ' 600 whatever the door model is.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit"
        If bCondition Then 'When triple sealed units are used.
            sTempValue = "600"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(76327, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "600")
        End If


        ' This rule reads the numeric fields iGAI and iGPI directly instead of going through
        ' CSRuleVariableValue, and oRule still carries the settings of rule 76327. It matches iGAI
        ' 6 or 7 together with iGPI 1, 2 or 20.
        bCondition = (gaProps.iGAI = 6 OrElse gaProps.iGAI = 7) AndAlso winProps.iGPI = 1
        If Not bCondition Then
            bCondition = (gaProps.iGAI = 6 OrElse gaProps.iGAI = 7) AndAlso winProps.iGPI = 2
        End If
        If Not bCondition Then
            bCondition = (gaProps.iGAI = 6 OrElse gaProps.iGAI = 7) AndAlso winProps.iGPI = 20
        End If
        If bCondition Then
            sTempValue = "180"
            ' If rc parses as a Single, the constant is added and the sum is written back as text.
            ' If the constant fails to parse, rc is replaced by the constant. If rc does not parse
            ' and is empty, the formatted error text is stored; a non-empty rc that does not parse
            ' is left as it is. Example: rc 600 becomes 780.
            If FormatAsSingle(rc, dblRuleReturnValue) Then
                If FormatAsSingle(sTempValue, dblStandardValue) Then
                    dblRuleReturnValue += dblStandardValue
                    rc = SingleToString(dblRuleReturnValue)
                Else
                    rc = sTempValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76328", "add to")
            End If
            ' The history entry is written whenever the condition held, even when rc stayed
            ' unchanged or now holds the error text.
            AddHistoryLogEntryStandardValueRule(76328, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "180")
        End If

        ' iGPI 5 cannot hold together with the 1, 2 or 20 of the previous rule, so at most one of
        ' the 180 and 120 additions applies. Example: base 203 with iGAI 6 and iGPI 5 gives 323.
        bCondition = (gaProps.iGAI = 6 OrElse gaProps.iGAI = 7) AndAlso winProps.iGPI = 5
        If bCondition Then
            sTempValue = "120"
            If FormatAsSingle(rc, dblRuleReturnValue) Then
                If FormatAsSingle(sTempValue, dblStandardValue) Then
                    dblRuleReturnValue += dblStandardValue
                    rc = SingleToString(dblRuleReturnValue)
                Else
                    rc = sTempValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76330", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "120")
        End If

        oRule.SetMainProperties(76331, 0, 1021, 0, 0, 0)
        ' The spacer bar addition needs the same iGAI 6 or 7 as the other Add rules, so it can
        ' stack on either of them. For example, 203 plus 120 plus 360 gives 683.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, gaProps.QV5_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 6
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, gaProps.QV5_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 7
        End If
        If bCondition Then 'When the grille application has a spacer bar included in the glass.
            sTempValue = "360"
            If FormatAsSingle(rc, dblRuleReturnValue) Then
                If FormatAsSingle(sTempValue, dblStandardValue) Then
                    dblRuleReturnValue += dblStandardValue
                    rc = SingleToString(dblRuleReturnValue)
                Else
                    rc = sTempValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76331", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instruction, "360")
        End If

        ' The result is the last assigned base plus every addition whose condition held.
        Return rc
    End Function
    ''' <summary>
    ''' Returns a bore-related instruction value. It is 2.125 when the bore requirements question
    ''' has any answer other than Unanswered. When that answer is Custom, the window's Handle
    ''' diameter float answer replaces it. With Unanswered no rule fires and an empty string is
    ''' returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case215(ByVal SourceWindow As AWindow,
                                                       ByVal AssemblyID As Integer,
                                                       ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim bCondition As Boolean

        ' The rule object is set up once with the window, its parent wrapping and its grille
        ' application, and both rules reuse it; only SetMainProperties changes between them.
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        'Question Variables
        Dim sQV As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV215(oWindow)
        ' Identifies the window and assembly for the Handle diameter question lookup in rule
        ' 44058.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(7211, 0, 215, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_BoreRequirementsAnswer, RuleSections.None, "Hardware", "Bore Requirements")) <> "Unanswered"
        If bCondition Then
            sQV = "2.125"
            sValue = sQV
            AddHistoryLogEntryStandardValueRule(7211, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "2.125")
        End If

        ' A Custom answer also satisfies rule 7211, so for a custom bore both rules fire and this
        ' one overwrites 2.125, leaving two history entries.
        oRule.SetMainProperties(44058, 0, 215, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_BoreRequirementsAnswer, RuleSections.None, "Hardware", "Bore Requirements")) = "Custom"
        If bCondition Then 'When the bore requirements answer is set to "Custom".
            sQV = GetWindowQuestionCurrentFloatValue(oAttributes, "Hardware", "Handle diameter")
            sValue = sQV
            ' Logged as a virtual function rule with the function name and its two arguments,
            ' unlike the standard value rules, which log a constant.
            AddHistoryLogEntryVirtualFunctionRule(44058, sValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", New String() {"Hardware", "Handle diameter"})
        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Returns the case 1085 instruction value by choosing a rule group from the window's base
    ''' product type. sValue starts empty, is passed into each matching group and is replaced by
    ''' that group's result. A product type matching none of the three therefore returns an empty
    ''' string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085(ByVal SourceWindow As AWindow,
                                                        ByVal AssemblyID As Integer,
                                                        ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim bCondition As Boolean

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New WindowInfo_WNAIV1085(oWindow)
        ' The light manual product type goes to the Luma rule group, which branches again on the
        ' Complete Door answer.
        bCondition = winProps.iBasePType = ProductTypes.pnt1124LightManual
        If bCondition Then 'if is Luma
            sValue = GetWindowInstructionValue_Case1085_R84233(AssemblyID, InstructionID, sValue, oRule, winProps)
        End If
        ' The sunroom and window branches follow the same pattern; each receives the value left by
        ' any earlier branch.
        bCondition = winProps.iBasePType = ProductTypes.pnt1243SunroomSystem
        If bCondition Then
            sValue = GetWindowInstructionValue_Case1085_R84236(AssemblyID, InstructionID, sValue, oRule, winProps)
        End If
        bCondition = winProps.iBasePType = ProductTypes.pnt1233Window
        If bCondition Then
            sValue = GetWindowInstructionValue_Case1085_R84238(AssemblyID, InstructionID, sValue, oRule, winProps)
        End If

        Return sValue
    End Function
#End Region
#Region "Luma"
    ''' <summary>
    ''' Sends control to one of two leaf rule methods according to the Complete Door answer: two
    ''' sets of panels go to R84234 and one set goes to R84235. Both tests compare that answer with
    ''' different texts, so at most one branch runs. Any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84233(ByVal AssemblyID As Integer,
                                                               ByVal InstructionID As Integer,
                                                               ByVal rc As String,
                                                               ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                                                               ByVal winProps As WindowInfo_WNAIV1085) As String
        oRule.SetMainProperties(84234, 0, 0, 0, 0, 0)
        Dim bCondition As Boolean =
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)"
        If bCondition Then
            ' The leaf method's result replaces rc; the leaf returns rc untouched when none of its
            ' rules match.
            rc = GetWindowInstructionValue_Case1085_R84234(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(84235, 0, 0, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)"
        If bCondition Then
            rc = GetWindowInstructionValue_Case1085_R84235(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assigns one of four Luma codes from the screen side and panel setup answers. With additional
    ''' options set to No, left gives LUMA-01 and right gives LUMA-02, whatever the screen
    ''' configuration. With Yes, Exterior Track gives LUMA-01 or LUMA-02 and Interior Track gives
    ''' LUMA-09 or LUMA-10. If nothing matches, for example Yes with any other configuration, the
    ''' caller's rc is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84234(ByVal AssemblyID As Integer,
                                                               ByVal InstructionID As Integer,
                                                               ByVal rc As String,
                                                               ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                                                               ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sTempValue As String = String.Empty

        oRule.SetMainProperties(84215, 0, 1085, 0, 0, 0)
        ' The side may come from either the Screen Side answer or the Luma Panel Setup answer. The
        ' four alternatives cover No with either source, and Yes with either source plus Exterior
        ' Track. AndAlso stops at the first comparison that fails.
        Dim bCondition As Boolean =
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Left"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        End If
        If bCondition Then
            sTempValue = "LUMA-01"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(84215, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "LUMA-01")
        End If

        ' Evaluated after LUMA-01. When the two side answers disagree, such as Screen Side Left
        ' and Panel Setup Right, both rules match and LUMA-02 overwrites LUMA-01.
        oRule.SetMainProperties(84216, 0, 1085, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Right"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        End If
        If bCondition Then
            sTempValue = "LUMA-02"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(84216, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "LUMA-02")
        End If

        ' Requires Yes and Interior Track, which rules out every way LUMA-01 and LUMA-02 can
        ' match. It can therefore only compete with LUMA-10.
        oRule.SetMainProperties(84219, 0, 1085, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Interior Track"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Interior Track"
        End If
        If bCondition Then
            sTempValue = "LUMA-09"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(84219, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "LUMA-09")
        End If

        ' Mirrors LUMA-09 for the right side. With Yes, Interior Track, Screen Side Left and Panel
        ' Setup Right, both rules match and LUMA-10 is kept. Example: Yes, Panel Setup Right and
        ' Interior Track give only LUMA-10.
        oRule.SetMainProperties(84220, 0, 1085, 0, 0, 0)
        bCondition =
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Interior Track"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.None, "Screen", "Luma Panel Setup")) = "Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Answer, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.None, "Screen", "Luma Screen Configuration")) = "Interior Track"
        End If
        If bCondition Then
            sTempValue = "LUMA-10"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(84220, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "LUMA-10")
        End If

        ' Returns the last matching code, or the incoming rc when no rule matched.
        Return rc
    End Function
#End Region
End Class
