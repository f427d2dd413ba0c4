' Builds instruction formula strings for window case 1128 by appending bracketed tokens to a
' running string, with one helper per rule branch. Each helper takes the accumulated string rc and
' tests window properties from winProps, such as product type, series and frame height. It also
' tests questionnaire answers read through CSRuleVariableValue. When a condition holds, the helper
' appends a token, logs the append with the updated string, and returns the extended string.
' Parent helpers such as the R89107 and R89111 routines call child routines and reassign rc from
' their return values, so tokens land in call order. The same oRule is shared across all steps and
' is re-stamped with SetMainProperties before most of the conditions that pass it to
' CSRuleVariableValue.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Appends operating-panel tokens for the folding-gliding and lift-slide product types. AndAlso
    ''' binds tighter than OrElse, so each condition is a set of product-type and answer pairs. More
    ''' than one rule can fire in a single call. For PT05a with "Left &amp; Right Operating Panels",
    ''' both the [FL-L] and the [FL-R] branches match, so rc gains "[FL-L][FL-R]" in that order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89143(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            ' result holds only the latest token. The accumulated output lives in rc, which is the
            ' value returned.
            Dim result As String = String.Empty

            'Rule #89143: 
            oRule.SetMainProperties(89100, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            ' Matches PT06c with either left exterior-view answer (plain or 3LITE), or PT05a with
            ' the left-and-right answer. Any other product type, including PT05b, skips this
            ' block.
            If _
                winProps.iPType = ProductTypes.PT06c_Folding_Gliding_Frame AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse _
                winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse _
                winProps.iPType = ProductTypes.PT06c_Folding_Gliding_Frame AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" _
                Then
                ' Result and result name the same local, because Visual Basic identifiers ignore
                ' case.
                Result = "[FL-L]"
                ' rc is passed ByVal, so appending here changes only the local copy. The caller
                ' sees the token only by assigning this method's return value.
                rc &= result
                ' The log call runs after the append, so the entry records rc with the new token
                ' already included.
                AddHistoryLogEntryStandardValueRule(89100, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[FL-L]")
            End If

            'Rule #89144: 
            oRule.SetMainProperties(89144, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            ' Mirrors the left-panel test: PT06c with either right exterior-view answer (plain or
            ' 3LITE), or PT05a with the left-and-right answer.
            If _
                winProps.iPType = ProductTypes.PT06c_Folding_Gliding_Frame AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse _
                winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse _
                winProps.iPType = ProductTypes.PT06c_Folding_Gliding_Frame AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
                Then
                Result = "[FL-R]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89144, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[FL-R]")
            End If

            'Rule #89145: 
            oRule.SetMainProperties(89145, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            ' The center-panel answers apply only to PT05a. [FLCL] and [FLCR] exclude each other
            ' because both test the same answer against different strings.
            If winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
                result = "[FLCL]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89145, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[FLCL]")
            End If

            'Rule #89147: 
            oRule.SetMainProperties(89147, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            If winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
                result = "[FLCR]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89147, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[FLCR]")
            End If

            ' PT05b gets [FL2C] with no questionnaire check, so no oRule setup precedes this test.
            ' None of the earlier conditions match PT05b, so for that type this is the only token
            ' the method adds.
            If winProps.iPType = ProductTypes.PT05b_Center_Operator_Lift_Slide_Window Then
                result = "[FL2C]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89146, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[FL2C]")
            End If

            Return rc
    End Function

    ''' <summary>
    ''' Handles the security-bar and frame-side part. When the security-bar answer is any of five
    ''' values, it delegates to the R89127 routine, then adds a side marker based on the assembly
    ''' number. Example: AssemblyID 127, answer "Security Bar" and frame height 60 append
    ''' "[SBH3][#FL]" to rc. The security-bar token comes first because that call runs first.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89111(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            'Rule #89127: 
            oRule.SetMainProperties(89127, NonCS_BillOfMaterials.BOMRuleSection.QTO, 0, 0, 0, 0)
            ' The five answers checked here are the only ones that reach the height-based
            ' security-bar logic. An empty answer, or any other answer, adds nothing from it.
            If _
                CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Security Bar" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Prep for Security Bar" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar White" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar Black" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Prep for Adjusted Security Bar" _
                Then
                ' rc is reassigned from the return value. Without the assignment, the child
                ' routine's tokens would be lost.
                rc = GetWindowInstructionValue_Case1128_R89127(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            ' AssemblyID 127 and 128 exclude each other, so at most one of [#FL] and [#FR] is
            ' appended. Any other AssemblyID gets neither marker.
            If AssemblyID = 127 Then
                '        'BOMInformationRecord#8484: [#FL]
                result = "[#FL]"
                rc &= result
                ' The history entry carries the full rc, so it also shows any security-bar tokens
                ' added before [#FL].
                AddHistoryLogEntryStandardValueRule(89119, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[#FL]")
            End If

            If AssemblyID = 128 Then
                '        'BOMInformationRecord#8485: [#FR]
                result = "[#FR]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89120, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[#FR]")
            End If

            Return rc
    End Function

    ''' <summary>
    ''' Chooses a security-bar token by frame height. The limit is 48 + 0 + 23.6875 = 71.6875. A
    ''' height of 72 takes the custom-value branch, while 71.6875 itself falls into the &lt;=
    ''' branches. Because the conditions split on &gt; versus &lt;=, a tall frame gets only the
    ''' custom value. A short frame gets [SBH3] or [SBH7], depending on the answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89127(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            ' Above the limit, the token comes from CustomBOMValue instead of a fixed string.
            If winProps.DV12_FrameHeightValue > 48.0! + 0.0! + 23.6875! Then
                '            'BOMInformationRecord#8133: [CUSTOMVALUE("GetShopBotSecurityBarValue")]
                result = CustomBOMValue("GetShopBotSecurityBarValue", New CustomBOMValueParam(oAttributes))
                rc &= result
                ' The custom-function log variant receives the function name instead of the
                ' appended token.
                AddHistoryLogEntryCustomFunctionRule(89268, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "GetShopBotSecurityBarValue")
            End If

            'Rule #89269: 
            oRule.SetMainProperties(89269, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            ' At or below the limit, any answer other than the three adjustable or prep-adjusted
            ' values gets [SBH3]. When this routine is reached through the R89111 routine, that
            ' means "Security Bar" or "Prep for Security Bar".
            If _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Adjustable Security Bar White" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Adjustable Security Bar Black" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Prep for Adjusted Security Bar" _
                Then
                result = "[SBH3]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89269, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SBH3]")
            End If

            'Rule #90706: 
            oRule.SetMainProperties(90706, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            ' Complements the previous test: at or below the limit, the three adjustable or
            ' prep-adjusted answers get [SBH7]. For a given height and answer, at most one of
            ' [SBH3] and [SBH7] therefore applies.
            If _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar White" OrElse _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Prep for Adjusted Security Bar" OrElse _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar Black" _
                Then
                '        'BOMInformationRecord#8894: ((([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Adjustable Security Bar White") OR ([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Prep for Adjusted Security Bar") OR ([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Adjustable Security Bar Black")
                result = "[SBH7]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(90706, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SBH7]")
            End If

            ' A call appends exactly one token when the answer is one of the five values that gate
            ' it in the R89111 routine: the custom value when the frame is tall, otherwise [SBH3]
            ' or [SBH7].
            Return rc
    End Function

    ''' <summary>
    ''' Uses the same height split, the same 71.6875 limit and the same tokens as the R89127
    ''' routine, but logs under its own rule numbers. Its [SBH7] condition lists the answers in a
    ''' different order. That does not change the result, because the OrElse alternatives are
    ''' independent.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89137(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            If winProps.DV12_FrameHeightValue > 48.0! + 0.0! + 23.6875! Then
                '            'BOMInformationRecord#8588: [CUSTOMVALUE("GetShopBotSecurityBarValue")]
                result = CustomBOMValue("GetShopBotSecurityBarValue", New CustomBOMValueParam(oAttributes))
                rc &= result
                AddHistoryLogEntryCustomFunctionRule(89935, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "GetShopBotSecurityBarValue")
            End If

            'Rule #89934: 
            oRule.SetMainProperties(89934, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            If _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Adjustable Security Bar White" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Adjustable Security Bar Black" AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) <> "Prep for Adjusted Security Bar" _
                Then
                result = "[SBH3]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89934, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SBH3]")
            End If

            'Rule #90707: 
            oRule.SetMainProperties(90707, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            If _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar White" OrElse _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Adjustable Security Bar Black" OrElse _
                winProps.DV12_FrameHeightValue <= 48.0! + 0.0! + 23.6875! AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.NameValue, winProps.QV11_Hardware_SecurityBarAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Hardware", "Security Bar")) = "Prep for Adjusted Security Bar" _
                Then
                '        'BOMInformationRecord#8895: ((([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Adjustable Security Bar White") OR ([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Adjustable Security Bar Black") OR ([DV12_FrameHeightValue] <= 48"+{Standard OR VariableIncrement(0.0 | [QV11_Hardware_SecurityBarAnswer] != "Security Bar Fixed Clip on MS Black")?}+23.6875") AND [QV11_Hardware_SecurityBarAnswer] == "Prep for Adjusted Security Bar")
                result = "[SBH7]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(90707, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SBH7]")
            End If

            Return rc
    End Function

    ''' <summary>
    ''' Adds assembly-side markers, an optional no-hardware marker, and series-dependent tokens
    ''' through four child routines. It reassigns rc after each call, so tokens accumulate in the
    ''' order the checks appear.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89107(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            ' As with the frame-side markers, 127 and 128 exclude each other, and other assembly
            ' numbers add no marker here.
            If AssemblyID = 127 Then
                '        'BOMInformationRecord#8578: [#ML]
                result = "[#ML]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89122, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[#ML]")
            End If

            If AssemblyID = 128 Then
                '        'BOMInformationRecord#8579: [#MR]
                result = "[#MR]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89121, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[#MR]")
            End If

            'Rule #89277: 
            oRule.SetMainProperties(89277, NonCS_BillOfMaterials.BOMRuleSection.QTO, 0, 0, 0, 0)
            ' The pairs are crossed: assembly 128 with the left 3LITE answer, or assembly 127 with
            ' the right 3LITE answer, both only for PT05a. Example: AssemblyID 128, PT05a and
            ' "Left Operating Panel (Exterior View 3LITE)" yield "[#MR][#NOHW]".
            If _
                AssemblyID = 128 AndAlso _
                    winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" OrElse _
                AssemblyID = 127 AndAlso _
                    winProps.iPType = ProductTypes.PT05a_Lift_Slide_Window AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NameValue, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
                Then
                ' [#NOHW] lands after the side marker appended above, because this call runs
                ' second.
                rc = GetWindowInstructionValue_Case1128_R89277(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            'Rule #89129: 
            oRule.SetMainProperties(89129, NonCS_BillOfMaterials.BOMRuleSection.QTO, 0, 0, 0, 0)
            ' AndAlso binds tighter than OrElse. Series 5, 21 and 6 therefore match outright,
            ' while series 23, 19 and 24 match only with the "Nuance" branding answer.
            If _
                winProps.iSeriesID = 5 OrElse _
                winProps.iSeriesID = 21 OrElse _
                winProps.iSeriesID = 6 OrElse _
                winProps.iSeriesID = 23 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) = "Nuance" OrElse _
                winProps.iSeriesID = 19 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) = "Nuance" OrElse _
                winProps.iSeriesID = 24 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) = "Nuance" _
                Then
                rc = GetWindowInstructionValue_Case1128_R89129(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            'Rule #89130: 
            oRule.SetMainProperties(89130, NonCS_BillOfMaterials.BOMRuleSection.QTO, 0, 0, 0, 0)
            ' Series 4, 22 and 2 match outright, while 23, 19 and 24 match only when the branding
            ' is not "Nuance". Given the same answer, a window of series 23, 19 or 24 reaches
            ' exactly one of the R89129 and R89130 routines. A series such as 7 reaches neither.
            If _
                winProps.iSeriesID = 4 OrElse _
                winProps.iSeriesID = 23 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) <> "Nuance" OrElse _
                winProps.iSeriesID = 19 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) <> "Nuance" OrElse _
                winProps.iSeriesID = 24 AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_ProductBrandingAnswer", RuleVariableTypes.NameValue, winProps.QV13_UnitType_ProductBrandingAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Unit Type", "Product Branding")) <> "Nuance" OrElse _
                winProps.iSeriesID = 22 OrElse _
                winProps.iSeriesID = 2 _
                Then
                rc = GetWindowInstructionValue_Case1128_R89130(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            'Rule #89151: 
            If _
                winProps.iSeriesID = 5 OrElse _
                winProps.iSeriesID = 4 OrElse _
                winProps.iSeriesID = 21 OrElse _
                winProps.iSeriesID = 22 _
                Then
                ' The enclosing check uses only iSeriesID, so no oRule setup precedes it. The two
                ' series lists here and below share no values. A series-5 window gets the R89129
                ' tokens and then the R89151 tokens, and a series-2 window gets the R89130 tokens
                ' and then the R89152 tokens.
                rc = GetWindowInstructionValue_Case1128_R89151(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            'Rule #89152: 
            If _
                winProps.iSeriesID = 19 OrElse _
                winProps.iSeriesID = 24 OrElse _
                winProps.iSeriesID = 23 OrElse _
                winProps.iSeriesID = 2 OrElse _
                winProps.iSeriesID = 6 _
                Then
                ' Series 19, 24 and 23 reach this call regardless of branding. Their tokens follow
                ' those of whichever branding-dependent routine ran above.
                rc = GetWindowInstructionValue_Case1128_R89152(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If

            ' rc can come back with nothing added, for example with AssemblyID 5 and a series
            ' outside every list.
            Return rc
    End Function

    ''' <summary>
    ''' Appends [#NOHW] unconditionally, because the If True block always runs. When the marker is
    ''' added depends entirely on the caller's assembly and panel check.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89277(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            If True Then
                result = "[#NOHW]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89276, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[#NOHW]")
            End If

            Return rc
    End Function

    ''' <summary>
    ''' Adds screen-kit tokens when a screen is chosen: [SK1H1] for handle height H1 and [SK1H3] for
    ''' H3. The two exclude each other because both test the same answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89129(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1128, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
            Dim result As String = String.Empty

            'Rule #89105: 
            oRule.SetMainProperties(89105, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            If _
                CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenOptionAnswer", RuleVariableTypes.NameValue, winProps.QV15_Screen_ScreenOptionAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Screen", "Screen Option")) <> "No Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.NameValue, winProps.QV16_Screen_ScreenHandleHeightAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Screen", "Screen Handle Height")) = "H1" _
                Then
                result = "[SK1H1]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89105, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SK1H1]")
            End If

            'Rule #89106: 
            oRule.SetMainProperties(89106, NonCS_BillOfMaterials.BOMRuleSection.QTO, 1128, 0, 0, 0)
            If _
                CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenOptionAnswer", RuleVariableTypes.NameValue, winProps.QV15_Screen_ScreenOptionAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Screen", "Screen Option")) <> "No Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.NameValue, winProps.QV16_Screen_ScreenHandleHeightAnswer, NonCS_BillOfMaterials.BOMRuleSection.QTO, "Screen", "Screen Handle Height")) = "H3" _
                Then
                result = "[SK1H3]"
                rc &= result
                AddHistoryLogEntryStandardValueRule(89106, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Formula, "[SK1H3]")
            End If

            ' rc returns unchanged for "No Screen" or for any other handle height, such as H2.
            Return rc
    End Function

End Class
