' These partial-class methods work out a numeric value for one liftslide window instruction (case
' 1026) as a running string total, rc. Each rule checks the window's question answers or its
' frame-height custom conditions and, on a match, adds a fixed amount to rc and writes a history
' entry. GetWindowInstructionValue_Case1026_R76484 is the entry point: it applies its own height
' rules and then hands rc to the R76488, R76518, R76559, R76569 and R76583 helpers. Each helper is
' reached only when its parent condition holds. The WindowInfo_WNAIV1026 object is shared by all
' of them and caches custom-condition results, so each height check is computed at most once per
' window. Every method takes rc ByVal and returns the updated string, so each caller must assign
' the result back.
Imports ZALDETIA.Contracts
Imports ZALDETIA.DataLayer.ParadigmPlus
Imports ZALDETIA.Foundation.Common
Imports ZALDETIA.Services.ParadigmPlus
Imports ZALDETIA.Services.Security
Imports ZALDETIA.Utility.Security

Partial Public Class GeneratedScript_BillOfMaterials
Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region "WNAIV Sub Methods (Liftslide Window)"

    ''' <summary>
    ''' Starts from the incoming rc and adds 250 when the frame height condition is 6, 6.8 or 6.10,
    ''' and 313 when it is 8. It then sets oRule to each parent rule id in turn and tests that
    ''' rule's answers. When a test passes, rc is replaced by the matching helper's return value.
    ''' The helpers run in a fixed order, so each one adds on top of the total the earlier ones
    ''' left.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76484(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        ' fResult receives rc parsed as a Single and fAddTo receives the rule's constant; both are
        ' reused by every add block in this method.
        Dim fResult As Single = 0
        Dim fAddTo As Single = 0

        ' CustomCondition is evaluated only while the CFNotSet flag is still True. The result is
        ' then stored on winProps and the flag cleared, so the sibling helper R76518 and later
        ' calls on the same window reuse the cached value. Clearing the flag before the value is
        ' stored would make later readers see the default False.
        If winProps.CFNotSet_isCallFrameHeight6 = True Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", _
                New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim lExpressionValue1 As Boolean = winProps.CF_isCallFrameHeight6
        ' The three height checks form a short-circuit OR: the 6.8 and 6.10 conditions are
        ' computed and cached only if the earlier ones are false, so some caches may stay unset
        ' after this method returns.
        If Not lExpressionValue1 Then
            If winProps.CFNotSet_isCallFrameHeight68 = True Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", _
                    New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            lExpressionValue1 = winProps.CF_isCallFrameHeight68
        End If
        If Not lExpressionValue1 Then
            If winProps.CFNotSet_isCallFrameHeight610 = True Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", _
                    New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            lExpressionValue1 = winProps.CF_isCallFrameHeight610
        End If
        ' Add block. If rc parses as a Single, the constant is added and rc is rewritten through
        ' SingleToString. For example, rc "100" with height 6 becomes the string form of 350. The
        ' inner Else replaces rc with the constant itself only if the constant fails to parse.
        If lExpressionValue1 Then
            sValue = "250"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76483", "add to")
            End If
            ' The history entry is written whenever the condition matched, with whatever rc ended
            ' up as (sum, error text or unchanged string) and the constant that was meant to be
            ' added.
            AddHistoryLogEntryStandardValueRule(76483, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "250")
        End If
        ' The height 8 test is not chained to the 6/6.8/6.10 result, so if both conditions report
        ' true, both 250 and 313 are added; rc "100" would then reach 663.
        If winProps.CFNotSet_isCallFrameHeight8 = True Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", _
                New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        lExpressionValue1 = winProps.CF_isCallFrameHeight8
        If lExpressionValue1 Then
            sValue = "313"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76486", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76486, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "313")
        End If
        ' SetMainProperties sets the rule id on oRule before CSRuleVariableValue reads any
        ' answers, so the reads that follow are made with oRule set to that rule; the same oRule
        ' object is then reset for each later rule.
        oRule.SetMainProperties(76488, 0, 0, 0, 0, 0)
        ' Interior frame material must be either "PVC Capped Inside" or "Aluminum Interior" for
        ' the jamb-width rules in R76488 to run.
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "Aluminum Interior")
        End If
        If lExpressionValue1 Then
            rc = GetWindowInstructionValue_Case1026_R76488(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(76518, 0, 0, 0, 0, 0)
        ' Jamb width must be "Other (Jamb Extension Included)" with either the 8 1/4 or the 9 1/4
        ' interior extension; the next two checks accept the same widths entered as a Custom
        ' overall width.
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")
        End If
        If Not lExpressionValue1 Then
            ' Here the Custom jamb overall width answer is compared against the number 8.25, and
            ' in the following test against 9.25, rather than against a text answer.
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionAnswer, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) = 8.25)
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionAnswer, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) = 9.25)
        End If
        If lExpressionValue1 Then
            rc = GetWindowInstructionValue_Case1026_R76518(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Only a "Security Bar" answer sends rc to R76559, which then adds its amount only for
        ' left-side operating panels.
        oRule.SetMainProperties(76559, 0, 0, 0, 0, 0)
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_SecurityBarAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV7_Hardware_SecurityBarAnswer, RuleSections.Frame, "Hardware", "Security Bar")) = "Security Bar")
        If lExpressionValue1 Then
            rc = GetWindowInstructionValue_Case1026_R76559(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Any of the four right or left-and-right operating panel answers routes rc to R76569,
        ' where the amount depends on the lock type.
        oRule.SetMainProperties(76569, 0, 0, 0, 0, 0)
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)")
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
        End If
        If lExpressionValue1 Then
            rc = GetWindowInstructionValue_Case1026_R76569(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Only the "Nail Fin Only" frame answer passes rc on to
        ' GetWindowInstructionValue_Case1026_R76583.
        oRule.SetMainProperties(76583, 0, 0, 0, 0, 0)
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only")
        If lExpressionValue1 Then
            rc = GetWindowInstructionValue_Case1026_R76583(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The returned rc is the caller's only way to get the total, since the parameter is ByVal
        ' and the string itself is never changed in place.
        Return rc
    End Function

    ''' <summary>
    ''' Adds 30 for the listed jamb widths (rule 76487) or 60 otherwise (rule 76489). Checked case
    ''' by case, the two conditions are disjoint and together cover every answer. A width of 5 3/8,
    ''' 6 5/8 or 7 1/4 standard, or "Other" with the 9 1/4 extension, gives 30. Any other width, or
    ''' "Other" with a different extension, gives 60. So exactly one of the two amounts is added on
    ''' each call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76488(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fAddTo As Single = 0

        ' Inside the helpers the third SetMainProperties argument is 1026, the case number,
        ' whereas the parent sets it to 0 for its routing rules.
        oRule.SetMainProperties(76487, 0, 1026, 0, 0, 0)
        Dim lExpressionValue1 As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""")
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)")
        End If
        If Not lExpressionValue1 Then
            ' For "Other" jambs only the 9 1/4 interior extension earns the 30 amount; the
            ' extension answer is read first and the width second, but AndAlso makes both
            ' necessary.
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        End If
        If lExpressionValue1 Then
            sValue = "30"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76487", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76487, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "30")
        End If
        oRule.SetMainProperties(76489, 0, 1026, 0, 0, 0)
        ' True when the jamb width is none of the four recognised answers, for example an
        ' unexpected or empty answer, which therefore falls into the 60 amount.
        lExpressionValue1 = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""")
        If Not lExpressionValue1 Then
            ' Covers "Other" jambs whose extension is anything but 9 1/4, including 8 1/4, Custom
            ' or an empty answer, completing the complement of rule 76487.
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")
        End If
        If lExpressionValue1 Then
            sValue = "60"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76489", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76489, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "60")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Uses the same frame height conditions as the entry method but with smaller amounts: 45 for
    ''' heights 6, 6.8 or 6.10 (rule 76517) and 60 for height 8 (rule 76520). It runs only for the 8
    ''' 1/4 and 9 1/4 jamb extension cases.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76518(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fAddTo As Single = 0

        ' When called from R76484 these caches are normally already set, because the entry method
        ' evaluated the height 6 condition before routing here; the CFNotSet guards still keep
        ' this method correct if it is reached with fresh window properties.
        If winProps.CFNotSet_isCallFrameHeight6 = True Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", _
                New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim lExpressionValue1 As Boolean = winProps.CF_isCallFrameHeight6
        If Not lExpressionValue1 Then
            If winProps.CFNotSet_isCallFrameHeight68 = True Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", _
                    New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            lExpressionValue1 = winProps.CF_isCallFrameHeight68
        End If
        If Not lExpressionValue1 Then
            If winProps.CFNotSet_isCallFrameHeight610 = True Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", _
                    New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            lExpressionValue1 = winProps.CF_isCallFrameHeight610
        End If
        ' For example, rc "280" with height 6.8 becomes the string form of 325 here; a
        ' non-numeric, non-empty rc would be left as is and still logged.
        If lExpressionValue1 Then
            sValue = "45"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76517", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76517, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "45")
        End If
        ' As in the entry method, height 8 is tested independently of the earlier OR, so both 45
        ' and 60 are added if both conditions report true.
        If winProps.CFNotSet_isCallFrameHeight8 = True Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", _
                New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        lExpressionValue1 = winProps.CF_isCallFrameHeight8
        If lExpressionValue1 Then
            sValue = "60"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76520", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76520, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "60")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Runs only when a security bar was chosen, and adds 60 under rule 76558 when the operating
    ''' panel is on the left. Right-panel windows with a security bar leave rc unchanged here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76559(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fAddTo As Single = 0

        ' The three accepted answers are the plain left panel, the 3LITE left panel and "Center
        ' Panel Operating Left"; the left-and-right panel answers are not included.
        oRule.SetMainProperties(76558, 0, 1026, 0, 0, 0)
        Dim lExpressionValue1 As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)")
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        End If
        ' With rc "340" and a left panel the result is the string form of 400; an empty rc becomes
        ' the formatted error text for 76558 instead.
        If lExpressionValue1 Then
            sValue = "60"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76558", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76558, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "60")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Adds an amount by lock type for right or left-and-right operating panels. Standard locks add
    ''' 30 (rule 76568), Level 40 handles or Mortise One Point add 60 (76570), and Mortise Two Point
    ''' adds 80 (76571). The answer is one string compared against distinct values, so at most one
    ''' of the three amounts applies. Any other lock type leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76569(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fAddTo As Single = 0

        oRule.SetMainProperties(76568, 0, 1026, 0, 0, 0)
        ' Both Standard variants, with the regular backplate or with the "D" backplate, are
        ' matched; the doubled quotes in the literal are VB escapes for the quote marks around D.
        Dim lExpressionValue1 As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate")
        End If
        If lExpressionValue1 Then
            sValue = "30"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76568", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76568, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "30")
        End If
        oRule.SetMainProperties(76570, 0, 1026, 0, 0, 0)
        ' Level 40 handles with either backplate and Mortise One Point share the 60 amount.
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate")
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate")
        End If
        If Not lExpressionValue1 Then
            lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Mortise One Point")
        End If
        If lExpressionValue1 Then
            sValue = "60"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76570", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76570, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "60")
        End If
        oRule.SetMainProperties(76571, 0, 1026, 0, 0, 0)
        ' For example, rc "400" with Mortise Two Point becomes the string form of 480; an empty rc
        ' becomes the 76571 error text instead.
        lExpressionValue1 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.Frame, "Hardware", "Lock Type")) = "Mortise Two Point")
        If lExpressionValue1 Then
            sValue = "80"
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fAddTo) = True Then
                    fResult = fResult + fAddTo
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76571", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76571, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Instruction, BomHistoryTargets.Value, "80")
        End If
        ' The lock-type amount has been applied on top of whatever total the entry method and the
        ' earlier helpers passed in, and is handed back for the entry method to assign.
        Return rc
    End Function

#End Region '"WNAIV Sub Methods (Liftslide Window)"

End Class
