' Reports window-level "Ignore" limitations for one window, based on its frame width, its
' operating-panel answer and whether the internal-only options answer is "Yes". One rule method
' tests six width-and-answer conditions. For each condition that holds, it asks the language
' custom conditions "IsFrench" and "IsEnglish". For each language that is true, it builds a
' limitation with its own rule message, links it to the two questions the conditions read, and
' appends it to the shared error list on SourceCommon. The language results are cached on winProps
' through paired NotSet flags, so CustomCondition runs at most once per language for a given
' winProps.
Imports System.Math

Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.DataHandler

Imports PK125591.GCLLib_1.CommonFunctions_GCL_OLD


Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

#Region "WindowLevel One Time Rules"

#Region "Err_8851"

    ''' <summary>
    ''' Other panels and center panels have separate width limits, each raised when the
    ''' internal-only answer is "Yes": 139.875 or 175.6875 for other panels, 141.25 or 177.125 for
    ''' center panels. Every comparison is strict, so a width exactly at a limit adds nothing. The
    ''' only effects are the appended limitations and the language flags cached on winProps.
    ''' </summary>
    <WeltaRia.JITInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R88514(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' l1 is reused for every limitation below; each one is added to the list before l1 is
        ' overwritten.
        Dim l1 As Limitations
        Dim ruleApplies As Boolean
        ' Matches any operating-panel answer except the two center-panel values, with
        ' internal-only not "Yes". Example: width 150, a non-center answer and internal-only "No"
        ' pass this block and the next, but not the two 175.6875 blocks, which need "Yes".
        If ((winProps.DV84_FrameWidthValue > 139.875) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            ' The custom condition is computed only the first time a block needs it. Clearing the
            ' NotSet flag afterwards lets every later block read the stored CF_IsFrench; without
            ' that, each block would call CustomCondition again.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                ' D38_FrameWidthFree is given as the limitation's subject, so the message attaches
                ' to the frame width even though the condition also reads the panel and
                ' internal-only answers.
                l1 = CreateLimitation(GetRuleMessage_88515(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                ' Linking both questions ties the limitation to the answers that, together with
                ' the width, triggered it.
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                ' The Contains guard stops a limitation that the list already reports as contained
                ' from being added a second time, for instance when this rule runs again against
                ' the same SourceCommon.
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

        ' Same condition as the block above, with only the language check and message changed. The
        ' two languages are independent, so a window for which both conditions are true gets both
        ' messages.
        If ((winProps.DV84_FrameWidthValue > 139.875) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                l1 = CreateLimitation(GetRuleMessage_88516(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

        ' Internal-only "Yes" raises the non-center limit to 175.6875. A width of 150 adds nothing
        ' here, while 180 adds the French message when IsFrench holds.
        If ((winProps.DV84_FrameWidthValue > 175.6875) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                l1 = CreateLimitation(GetRuleMessage_88517(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

        ' English counterpart of the block above, sharing the cached IsEnglish result.
        If ((winProps.DV84_FrameWidthValue > 175.6875) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                l1 = CreateLimitation(GetRuleMessage_88518(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

        ' ruleApplies is reset before each center-panel group so that a match from an earlier
        ' group cannot carry over.
        ruleApplies = False
        ' Example: width 150, "Center Panel Operating Left", internal-only "No". Since 150 >
        ' 141.25, ruleApplies becomes True. All four earlier blocks failed for this window because
        ' its answer is a center-panel value.
        If ((winProps.DV84_FrameWidthValue > 141.25) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            ' On a match, the Right test below is skipped.
            ruleApplies = True
        End If
        If ((Not ruleApplies) AndAlso (winProps.DV84_FrameWidthValue > 141.25) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            ruleApplies = True
        End If
        ' A matching center-panel window gets the French message and the English one, each by its
        ' own language check.
        If ruleApplies Then
            ' If no earlier block computed IsFrench for this winProps, it is computed here;
            ' otherwise the cached value is used.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                l1 = CreateLimitation(GetRuleMessage_88519(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
            ' IsEnglish is checked whether or not IsFrench was true, so one window can collect
            ' both messages from this group.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                l1 = CreateLimitation(GetRuleMessage_88522(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

        ' Second center-panel group, for internal-only "Yes", with the higher limit 177.125. A
        ' width of 160 passes neither center-panel group when internal-only is "Yes", but passes
        ' the 141.25 group when it is not.
        ruleApplies = False
        If ((winProps.DV84_FrameWidthValue > 177.125) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            ruleApplies = True
        End If
        If ((Not ruleApplies) AndAlso (winProps.DV84_FrameWidthValue > 177.125) AndAlso (winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            ruleApplies = True
        End If
        ' As with the group above, each language adds its own message.
        If ruleApplies Then
            ' The cached language results from any earlier block are reused here, so this group
            ' adds no further CustomCondition calls once both languages are known.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                ' Messages 88520 and 88521 belong only to this internal-only "Yes" group. The same
                ' window cannot also match the group above, because the two groups need opposite
                ' internal-only answers.
                l1 = CreateLimitation(GetRuleMessage_88520(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                l1 = CreateLimitation(GetRuleMessage_88521(), LimitationLevels.WindowLevel, LimitationTypes.Ignore, winProps.D38_FrameWidthFree)
                l1.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                ' As everywhere in this method, adding depends on the list's Contains result, so
                ' calling the method repeatedly for the same window keeps each message listed once
                ' as far as Contains recognises it.
                If Not SourceCommon.LimitationErrors.Contains(l1) Then SourceCommon.LimitationErrors.Add(l1)
            End If
        End If

    End Sub
#End Region

#End Region
End Class
