#Region "Imports statements"

Option Explicit On 

Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports ZALDETIA.Business.Model
Imports ZALDETIA.BusinessLogic.Helpers
Imports ZALDETIA.BusinessLogic.Models
Imports ZALDETIA.DataAccessLayer.PLMModels
Imports ZALDETIA.BusinessLogic.Enums
Imports ZALDETIA.DataAccessLayer.Helpers


#End Region
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated functions (single level)"

#Region "Window question: Screen Side, LUMA Panel Setup"
    ''' <summary>
    ''' Both rules are evaluated on every call, and rc is ByVal, so the caller sees the result only
    ''' through the return value. If Screen Side is "Left" and Luma Panel Setup is "Right", both
    ''' rules fire and both are logged, but LUMA-06 is what gets returned. If neither rule fires,
    ''' the passed-in rc comes back unchanged, not an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84235(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sReturnValue As String = String.Empty
        Dim bOR As Boolean

        '**  RULE 1: LUMA-05
        '**  Translated RULE (84223)
        '**      AVS1:    WINDOW: Intake Louver
        '**      If:   (WINDOW : Screen - Screen Side = "Left" Or WINDOW : Screen - Luma Panel Setup = "Left")
        oRule.SetMainProperties(84223, 0, 1085, 0, 0, 0)
        bOR = False
        ' Once bOR is True, the next line's check is skipped, so the second question is not read
        ' through CSRuleVariableValue.
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.QSTN_SHEET, "Screen", "Screen Side")) = "Left"
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Panel Setup")) = "Left"
        If bOR Then

            '**          Then include Virtual Part: LUMA-05
            sReturnValue = "LUMA-05"
            ' sReturnValue only stages the part code. rc is what is returned and logged.
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84223, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-05")

        End If

        '**          End If
        '**      End Rule

        '**  RULE 2: LUMA-06
        '**  Translated RULE (84224)
        '**      AVS1:    WINDOW: Exhaust Louver
        '**      If:   (WINDOW : Screen - Screen Side = "Right" Or WINDOW : Screen - Luma Panel Setup = "Right")
        oRule.SetMainProperties(84224, 0, 1085, 0, 0, 0)
        bOR = False
        ' Resetting bOR first keeps the rule 1 result from carrying into this rule.
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.QSTN_SHEET, "Screen", "Screen Side")) = "Right"
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV7_Screen_LumaPanelSetupAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV7_Screen_LumaPanelSetupAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Panel Setup")) = "Right"
        If bOR Then

            '**          Then include Virtual Part: LUMA-06
            sReturnValue = "LUMA-06"
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84224, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-06")

        End If

        '**          End If
        '**      End Rule
        Return rc
    End Function

#End Region 'Screen Side, LUMA Panel Setup
#Region "Window question: Complete Door"
    ''' <summary>
    ''' This routes on the Complete Door answer. It passes rc through to R84237 or R84240, which set
    ''' the part code. Its own rules use 0 as the third SetMainProperties argument, where the part
    ''' rules use 1085.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84236(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String

        '**  RULE 1: 
        '**  Translated RULE (84237)
        '**      AVS1:    WINDOW: Frame
        '**      If:   WINDOW : Frame - Complete Door = "Complete Door (2 Sets of Panel)"
        oRule.SetMainProperties(84237, 0, 0, 0, 0, 0)
        ' rc is threaded into the child so that, when the child's rule does not fire, the incoming
        ' value survives.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.QSTN_SHEET, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then

            '**          Then ADD Price Level:
            rc = GetWindowInstructionValue_Case1085_R84237(AssemblyID, InstructionID, rc, oRule, winProps)
            '**          End Rule

        End If

        '**      End Rule
        '**  RULE 2: 
        '**  Translated RULE (84240)
        '**      AVS1:    WINDOW: Frame
        '**      If:   WINDOW : Frame - Complete Door = "Half Door (1 Set of Panel)"
        oRule.SetMainProperties(84240, 0, 0, 0, 0, 0)
        ' If the answer matches neither door string, no child runs and rc returns as passed in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.QSTN_SHEET, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then

            '**          Then ADD Price Level:
            rc = GetWindowInstructionValue_Case1085_R84240(AssemblyID, InstructionID, rc, oRule, winProps)
            '**          End Rule

        End If

        '**      End Rule
        Return rc
    End Function


#End Region 'Complete Door
#Region "Window question: Show Additional Options  (Internal Only)"
    Private Function GetWindowInstructionValue_Case1085_R84237(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sReturnValue As String = String.Empty
        Dim bOR As Boolean

        '**      RULE 1: LUMA-03
        '**  Translated RULE (84217)
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   (WINDOW : Unit Type - Show Additional Options  (Internal Only) = "No" Or
        '**WINDOW : Unit Type - Show Additional Options  (Internal Only) = "Yes") And
        '**WINDOW : Screen - Luma Screen Configuration = "Exterior Track"
        oRule.SetMainProperties(84217, 0, 1085, 0, 0, 0)
        bOR = False
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "No"
        ' A "No" answer alone makes this rule fire. "Exterior Track" is checked only when the
        ' answer is "Yes", because the AndAlso belongs to this one assignment. The line is also
        ' skipped once bOR is already True. Any other or empty answer leaves rc as it was passed
        ' in.
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        If bOR Then

            '**          Then include Virtual Part: LUMA-03
            sReturnValue = "LUMA-03"
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84217, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-03")

        End If

        '**          End If
        '**      End Rule
        Return rc
    End Function

    ''' <summary>
    ''' Sets LUMA-07 under the same answer conditions as R84237, which sets LUMA-03. Which of the
    ''' two is reached depends on the door answer routed by R84236.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84240(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sReturnValue As String = String.Empty
        Dim bOR As Boolean

        '**      RULE 2: LUMA-07
        '**  Translated RULE (84225)
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   (WINDOW : Unit Type - Show Additional Options  (Internal Only) = "No" Or
        '**WINDOW : Unit Type - Show Additional Options  (Internal Only) = "Yes") And
        '**WINDOW : Screen - Luma Screen Configuration = "Exterior Track"
        oRule.SetMainProperties(84225, 0, 1085, 0, 0, 0)
        bOR = False
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "No"
        ' A "No" answer alone makes this rule fire. "Exterior Track" is checked only together with
        ' "Yes", and this line is skipped once bOR is True. Any other or empty answer returns rc
        ' unchanged.
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        If bOR Then

            '**          Then include Virtual Part: LUMA-07
            sReturnValue = "LUMA-07"
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84225, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-07")

        End If

        '**          End If
        '**      End Rule
        Return rc
    End Function


#End Region 'Show Additional Options  (Internal Only)
#Region "Window question: Complete Door"
    ''' <summary>
    ''' This mirrors R84236 but routes to R84239 and R84241, so the same door answer yields a
    ''' different set of part codes.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84238(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String

        '**  RULE 1: 
        '**  Translated RULE (84239)
        '**      AVS1:    WINDOW: Frame
        '**      If:   WINDOW : Frame - Complete Door = "Complete Door (2 Sets of Panel)"
        oRule.SetMainProperties(84239, 0, 0, 0, 0, 0)
        ' If the answer matches neither door string, neither R84239 nor R84241 runs and rc returns
        ' unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.QSTN_SHEET, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then

            '**          Then ADD Price Level:
            rc = GetWindowInstructionValue_Case1085_R84239(AssemblyID, InstructionID, rc, oRule, winProps)
            '**          End Rule

        End If

        '**      End Rule
        '**  RULE 2: 
        '**  Translated RULE (84241)
        '**      AVS1:    WINDOW: Frame
        '**      If:   WINDOW : Frame - Complete Door = "Half Door (1 Set of Panel)"
        oRule.SetMainProperties(84241, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.QSTN_SHEET, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then

            '**          Then ADD Price Level:
            rc = GetWindowInstructionValue_Case1085_R84241(AssemblyID, InstructionID, rc, oRule, winProps)
            '**          End Rule

        End If

        '**      End Rule
        Return rc
    End Function


#End Region 'Complete Door
#Region "Window question: Show Additional Options  (Internal Only)"
    ''' <summary>
    ''' All three conditions must hold. Complete Door is checked again here, so this function
    ''' enforces it even apart from R84238.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84239(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sReturnValue As String = String.Empty
        Dim bAND As Boolean

        '**      RULE 1: LUMA-04
        '**  Translated RULE (84218)
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   ProductType = eWindowType.ProductTypes.BottomHungWindow And
        '**WINDOW : Frame - Complete Door = "Complete Door (2 Sets of Panel)" And
        '**WINDOW : Screen - Luma Screen Configuration = "Exterior Track"
        oRule.SetMainProperties(84218, 0, 1085, 0, 0, 0)
        ' bAND starts True so the first test decides. The first False skips all later lookups.
        bAND = True
        ' Any product type other than BottomHungWindow stops the rule before any question answer
        ' is read.
        If bAND Then bAND = winProps.iBasePType = ProductTypes.BottomHungWindow
        If bAND Then bAND = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Frame_CompleteDoorAnswer, RuleSections.QSTN_SHEET, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)"
        If bAND Then bAND = CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        If bAND Then

            '**          Then include Virtual Part: LUMA-04
            sReturnValue = "LUMA-04"
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84218, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-04")

        End If

        '**          End If
        '**      End Rule
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same answer conditions as R84240 but returns LUMA-08. It is reached through R84238
    ''' for a half door.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1085_R84241(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1085) As String
        Dim sReturnValue As String = String.Empty
        Dim bOR As Boolean

        '**      RULE 2: LUMA-08
        '**  Translated RULE (84226)
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   (WINDOW : Unit Type - Show Additional Options  (Internal Only) = "No" Or
        '**WINDOW : Unit Type - Show Additional Options  (Internal Only) = "Yes") And
        '**WINDOW : Screen - Luma Screen Configuration = "Exterior Track"
        oRule.SetMainProperties(84226, 0, 1085, 0, 0, 0)
        bOR = False
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "No"
        ' A "No" answer alone makes this rule fire. "Exterior Track" is checked only together with
        ' "Yes", and this line is skipped once bOR is True. Any other or empty answer returns rc
        ' unchanged.
        If Not bOR Then bOR = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV8_Screen_LumaScreenConfigurationAnswer, RuleSections.QSTN_SHEET, "Screen", "Luma Screen Configuration")) = "Exterior Track"
        If bOR Then

            '**          Then include Virtual Part: LUMA-08
            sReturnValue = "LUMA-08"
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(84226, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "LUMA-08")

        End If

        '**          End If
        '**      End Rule
        Return rc
    End Function


#End Region 'Show Additional Options  (Internal Only)
#Region "Window question: Mail Slot Width"
    ''' <summary>
    ''' Returns an empty string unless Mail Slot is "Custom Prep". In that case it returns the
    ''' display name of the Mail Slot Width answer, which may itself be empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case246(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty

        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing


        Dim oRule As BOMRule   'this variable represents the rule we will use to contain context (parts list, wrapping, window)

        'DataContext information

        sourceWrapping = SourceWindow.ParentWrapping
        grilleapp = SourceWindow.Grilleapp

        ' oRule is given the window, wrapping and grille app before any rule runs. Every
        ' CSRuleVariableValue call below reads its context from it.
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = sourceWrapping
        oRule.GrilleApp = grilleapp

        Dim answer_text As String = String.Empty
        Dim bRuleEvals As Boolean

        ' Retrieve information about the window prior to firing rules.

        Dim winProps As New WindowInfo_WNAIV246(SourceWindow)
        ' lookIn ties the answer lookups to this window and this AssemblyID.
        Dim lookIn As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '**  RULE 1: 
        '**  Translated RULE (8205)
        '**      AVS1:    WINDOW: Hardware
        '**      If:   WINDOW : Hardware - Mail Slot = "Custom Prep"
        oRule.SetMainProperties(8205, 0, 246, 0, 0, 0)
        bRuleEvals = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot")) = "Custom Prep"
        If bRuleEvals Then

            '**          Then return: QV("Hardware", "Mail Slot Width") 
            answer_text = GetWindowQuestionCurrentAnswerDisplayName(lookIn, "Hardware", "Mail Slot Width")
            rc = answer_text
            'set property for history logging
            AddHistoryLogEntryVirtualFunctionRule(8205, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "Get Question Current Answer Display Name (Window)", "Hardware", "Mail Slot Width")

            '**          End Rule

        End If

        '**      End Rule
        Return rc
    End Function

#End Region 'Mail Slot Width
#Region "Window question: Mail Slot Panel Number"
    ''' <summary>
    ''' Builds the mail slot value in steps. One width is fetched per assembly (rules 1 to 5), then
    ''' rules 6 and 7 adjust it in order. Later rules work on rc as left by earlier ones, so the
    ''' rule order must be kept.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case247(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty

        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing


        Dim oRule As BOMRule   'this variable represents the rule we will use to contain context (parts list, wrapping, window)

        'DataContext information

        sourceWrapping = SourceWindow.ParentWrapping
        grilleapp = SourceWindow.Grilleapp

        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = sourceWrapping
        oRule.GrilleApp = grilleapp

        Dim math_text As String = String.Empty
        Dim answer_value As Single = 0
        Dim math_value As Single = 0
        Dim bRuleEvals As Boolean

        ' Retrieve information about the window prior to firing rules.

        Dim winProps As New WindowInfo_WNAIV247(SourceWindow)
        ' lookIn passes this window and AssemblyID to the GetSlabWidth and GetSideliteWidth custom
        ' functions.
        Dim lookIn As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '**  RULE 1: 
        '**  Translated RULE (8176)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   Unknown_AVSClass_Function (INSTRUCTION::Assembly::AssemblyID = "1-Lite Frame Assembly" And WINDOW : Hardware - Mail Slot Panel Number = "Panel 1")
        oRule.SetMainProperties(8176, 17, 247, 0, 0, 0)
        ' Rules 1 to 5 each require a different AssemblyID (17, 30, 31, 32, 52), so at most one of
        ' them fires per call, and their order among themselves does not matter. The second
        ' argument of SetMainProperties holds the same assembly number for each of them.
        bRuleEvals = AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotPanelNumberAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotPanelNumberAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Panel Number")) = "Panel 1"
        ' Repeating the AssemblyID test only narrows the result. AndAlso skips the centered-width
        ' lookup once the earlier part is False.
        bRuleEvals = bRuleEvals AndAlso AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            ' This replaces rc with the custom function's value rather than adding to it.
            ' math_text carries the same text into the history entry.
            rc = CustomBOMValue("GetSlabWidth", New CustomBOMValueParam(lookIn))
            math_text = rc
            AddHistoryLogEntryCustomFunctionRule(8176, _
                math_text, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "GetSlabWidth")
        End If

        '**      End Rule
        '**  RULE 2: 
        '**  Translated RULE (8179)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   Unknown_AVSClass_Function (INSTRUCTION::Assembly::AssemblyID = "1-Lite Frame Assembly" And WINDOW : Hardware - Mail Slot Panel Number = "Panel 2")
        oRule.SetMainProperties(8179, 30, 247, 0, 0, 0)
        bRuleEvals = AssemblyID = 30 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotPanelNumberAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotPanelNumberAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Panel Number")) = "Panel 2"
        bRuleEvals = bRuleEvals AndAlso AssemblyID = 30 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            rc = CustomBOMValue("GetSlabWidth", New CustomBOMValueParam(lookIn))
            math_text = rc
            AddHistoryLogEntryCustomFunctionRule(8179, _
                math_text, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "GetSlabWidth")
        End If

        '**      End Rule
        '**  RULE 3: 
        '**  Translated RULE (8182)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   Unknown_AVSClass_Function (INSTRUCTION::Assembly::AssemblyID = "1-Lite Frame Assembly" And WINDOW : Hardware - Mail Slot Panel Number = "Panel 3")
        oRule.SetMainProperties(8182, 31, 247, 0, 0, 0)
        bRuleEvals = AssemblyID = 31 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotPanelNumberAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotPanelNumberAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Panel Number")) = "Panel 3"
        bRuleEvals = bRuleEvals AndAlso AssemblyID = 31 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            rc = CustomBOMValue("GetSlabWidth", New CustomBOMValueParam(lookIn))
            math_text = rc
            AddHistoryLogEntryCustomFunctionRule(8182, _
                math_text, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "GetSlabWidth")
        End If

        '**      End Rule
        '**  RULE 4: 
        '**  Translated RULE (8185)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   Unknown_AVSClass_Function (INSTRUCTION::Assembly::AssemblyID = "1-Lite Frame Assembly" And WINDOW : Hardware - Mail Slot Panel Number = "Panel 4")
        oRule.SetMainProperties(8185, 32, 247, 0, 0, 0)
        bRuleEvals = AssemblyID = 32 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotPanelNumberAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotPanelNumberAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Panel Number")) = "Panel 4"
        bRuleEvals = bRuleEvals AndAlso AssemblyID = 32 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            rc = CustomBOMValue("GetSlabWidth", New CustomBOMValueParam(lookIn))
            math_text = rc
            AddHistoryLogEntryCustomFunctionRule(8185, _
                math_text, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "GetSlabWidth")
        End If

        '**      End Rule
        '**  RULE 5: 
        '**  Translated RULE (8191)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   Unknown_AVSClass_Function (INSTRUCTION::Assembly::AssemblyID = "With Sideline Assembly")
        oRule.SetMainProperties(8191, 52, 247, 0, 0, 0)
        ' Assembly 52 has no panel-number condition and takes GetSideliteWidth instead of
        ' GetSlabWidth.
        bRuleEvals = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            rc = CustomBOMValue("GetSideliteWidth", New CustomBOMValueParam(lookIn))
            math_text = rc
            AddHistoryLogEntryCustomFunctionRule(8191, _
                math_text, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "GetSideliteWidth")
        End If

        '**      End Rule
        '**  RULE 6: 
        '**  Translated RULE (8193)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   True
        bRuleEvals = True
        If bRuleEvals Then

            '**          Then add to BOM Value: -slot width (info still missing)
            math_text = "-slot width (info still missing)"
            If FormatAsSingle(rc, answer_value) Then
                If FormatAsSingle(math_text, math_value) Then
                    answer_value += math_value
                    rc = SingleToString(answer_value)
                Else
                    rc = math_text
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "8193", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(8193, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToBOMValue, BomHistoryTargets.eWindowTarget, "-slot width (info still missing)")
        End If

        '**      End Rule
        '**  RULE 7: A-xxxx - Hardware - Mail Slot Width
        '**  Translated RULE (8196)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash
        '**      AVS1:    WINDOW: Hardware
        '**      If:   WINDOW : Hardware - Mail Slot Centered about the Width = "Yes"
        oRule.SetMainProperties(8196, 0, 247, 0, 0, 0)
        ' Halving happens only when the centered answer is "Yes", the same answer that gates rules
        ' 1 to 5. When the slot is not centered, no width is fetched and none is halved here.
        bRuleEvals = CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MailSlotCenteredabouttheWidthAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV3_Hardware_MailSlotCenteredabouttheWidthAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot Centered about the Width")) = "Yes"
        If bRuleEvals Then

            '**          Then multiply BOM Value by: .5
            math_text = ".5"
            ' Worked number: if rc is "36", the result is 18, written back through SingleToString.
            ' Text in rc that does not parse is left as it is. An empty rc becomes m_sError
            ' formatted with "8196" and "multiply by", so an empty result turns into an error text
            ' instead of staying empty.
            If FormatAsSingle(rc, answer_value) Then
                If FormatAsSingle(math_text, math_value) Then
                    answer_value *= math_value
                    rc = SingleToString(answer_value)
                Else
                    rc = math_text
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "8196", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(8196, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eMultiplyBOMValueBy, BomHistoryTargets.eWindowTarget, ".5")

            '**          End Rule

        End If

        '**      End Rule
        Return rc
    End Function

#End Region 'Mail Slot Panel Number
#Region "Window question: Dr. Hahn Mailbox"
    ''' <summary>
    ''' Returns the Mail Slot display name by default. For an installed Dr Hahn mailbox, it returns
    ''' that question's display name with " DR. HAHN MAILBOX" appended.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case579(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty

        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing


        Dim oRule As BOMRule   'this variable represents the rule we will use to contain context (parts list, wrapping, window)

        'DataContext information

        sourceWrapping = SourceWindow.ParentWrapping
        grilleapp = SourceWindow.Grilleapp

        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = sourceWrapping
        oRule.GrilleApp = grilleapp

        Dim answer_text As String = String.Empty
        Dim bRuleEvals As Boolean

        ' Retrieve information about the window prior to firing rules.

        Dim winProps As New WindowInfo_WNAIV579(SourceWindow)
        Dim lookIn As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '**  RULE 1: A-xxxx
        '**  Translated RULE (47145)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash, 2-Lite Frame, 2-Lite Sash, 3-Lite Frame, Frame Assembly w\Snap Stops, Grille/App - Circles and Ellipses, Grille/App - Clipped Corners, Grille/App - Frame and Sash Window, Grille/App - Perpendicular, Grille/App - Rectangles, Grille/App - Square Bars, Grille/App - Tapered Bars, Mull Assembly, Parallel Mull Assembly, With Sideline Assembly
        '**      AVS1:    WINDOW: Hardware
        '**      If:   True
        bRuleEvals = True
        ' Rule 1 always fires and sets the default of the Mail Slot display name.
        ' SetMainProperties is not called before it.
        If bRuleEvals Then

            ' This display name is returned as is, even when it is empty.
            answer_text = GetWindowQuestionCurrentAnswerDisplayName(lookIn, "Hardware", "Mail Slot")
            rc = answer_text
            'set property for history logging
            AddHistoryLogEntryVirtualFunctionRule(47145, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "Get Question Current Answer Display Name (Window)", "Hardware", "Mail Slot")

        End If

        '**      End Rule
        '**  RULE 2: A-xxxx Dr Hahn
        '**  Translated RULE (50670)
        '**      AVS Assembly:   WINDOWS: 1-Lite Frame, 1-Lite Sash, 2-Lite Frame, 2-Lite Sash, 3-Lite Frame, Frame Assembly w\Snap Stops, Grille/App - Circles and Ellipses, Grille/App - Clipped Corners, Grille/App - Frame and Sash Window, Grille/App - Perpendicular, Grille/App - Rectangles, Grille/App - Square Bars, Grille/App - Tapered Bars, Mull Assembly, Parallel Mull Assembly, With Sideline Assembly
        '**      AVS1:    WINDOW: Hardware
        '**      If:   WINDOW : Hardware - Mail Slot = "Installed Dr Hahn Mailbox"
        oRule.SetMainProperties(50670, 0, 579, 0, 0, 0)
        ' When this matches, it overwrites the rule 1 result instead of adding to it.
        bRuleEvals = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MailSlotAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_Hardware_MailSlotAnswer, RuleSections.QSTN_SHEET, "Hardware", "Mail Slot")) = "Installed Dr Hahn Mailbox"
        If bRuleEvals Then

            ' The text comes from the "Dr. Hahn Mailbox" question, not from "Mail Slot" as in rule
            ' 1.
            answer_text = GetWindowQuestionCurrentAnswerDisplayName(lookIn, "Hardware", "Dr. Hahn Mailbox")
            rc = answer_text
            'set property for history logging
            AddHistoryLogEntryVirtualFunctionRule(50670, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "Get Question Current Answer Display Name (Window)", "Hardware", "Dr. Hahn Mailbox")

            ' The rule ID is switched before appending, so the appended step is logged under
            ' 50671. Rule 50671 has no condition of its own and runs only inside 50670.
            oRule.SetMainProperties(50671, 0, 579, 0, 0, 0)

            ' The leading space separates the suffix from the display name: a display name of "A"
            ' gives "A DR. HAHN MAILBOX". An empty display name leaves rc as " DR. HAHN MAILBOX",
            ' with its leading space.
            answer_text = " DR. HAHN MAILBOX"
            rc = rc & answer_text
            AddHistoryLogEntryStandardValueRule(50671, _
                rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAppendToBOMValue, BomHistoryTargets.eWindowTarget, " DR. HAHN MAILBOX")

        End If

        '**      End Rule
        Return rc
    End Function

#End Region 'Dr. Hahn Mailbox
#Region "Window question: Mastergrain Frame"
    ''' <summary>
    ''' Returns "No" unless Mastergrain Frame is answered "Mastergrain Frame", in which case it
    ''' returns "Yes". Only winProps is read, so no BOMLookupRoutineAttributes is built here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1043(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty

        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing


        Dim oRule As BOMRule   'this variable represents the rule we will use to contain context (parts list, wrapping, window)

        'DataContext information

        sourceWrapping = SourceWindow.ParentWrapping
        grilleapp = SourceWindow.Grilleapp

        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = sourceWrapping
        oRule.GrilleApp = grilleapp

        Dim answer_text As String = String.Empty
        Dim bRuleEvals As Boolean

        ' Retrieve information about the window prior to firing rules.

        Dim winProps As New WindowInfo_WNAIV1043(SourceWindow)

        '**  RULE 6: 
        '**  Translated RULE (79853)
        '**      AVS Assembly:   WINDOWS: Frame Assembly w/Slab, Frame Assembly w\box, Sash Assembly w\Slab,
        '**Sash Assembly w\box, Slab Assembly, Unit Assembly
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   True
        bRuleEvals = True
        ' This unconditional "No" must stay before rule 17. With the order reversed, "No" would
        ' always overwrite "Yes".
        If bRuleEvals Then

            '**          Then return: No
            answer_text = "No"
            rc = answer_text
            'set property for history logging
            AddHistoryLogEntryStandardValueRule(79853, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "No")

            '**          End Rule

        End If

        '**      End Rule
        '**  RULE 17: 
        '**  Translated RULE (79854)
        '**      AVS Assembly:   WINDOWS: Frame Assembly w/Slab, Frame Assembly w\box, Sash Assembly w\Slab,
        '**Sash Assembly w\box, Slab Assembly, Unit Assembly
        '**      AVS1:    WINDOW: Unit Type
        '**      If:   WINDOW : Unit Type - Mastergrain Frame = "Mastergrain Frame"
        oRule.SetMainProperties(79854, 0, 1043, 0, 0, 0)
        ' Any other answer, including an empty one, leaves the "No" from rule 6. SetMainProperties
        ' is called here only, not for rule 6.
        bRuleEvals = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MastergrainFrameAnswer", RuleVariableTypes.WINDOW_QV, winProps.QV2_UnitType_MastergrainFrameAnswer, RuleSections.QSTN_SHEET, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame"
        If bRuleEvals Then

            '**          Then return: Yes
            answer_text = "Yes"
            rc = answer_text
            'set property for history logging
            AddHistoryLogEntryStandardValueRule(79854, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eReturnBOMValueCommand, BomHistoryTargets.eWindowTarget, "Yes")

            '**          End Rule

        End If

        '**      End Rule
        Return rc
    End Function

#End Region 'Mastergrain Frame

#End Region 'Generated functions (single level)

End Class
