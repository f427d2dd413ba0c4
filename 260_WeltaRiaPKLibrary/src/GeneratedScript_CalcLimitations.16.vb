' Checks one window against a fixed set of width-based rules and adds a Notice-level Operating
' limitation to SourceCommon.LimitationErrors for each rule that holds.
' ApplyRuleBasedLimitations_R88523 combines frame-width thresholds with the operating-panel answer
' and the internal-only options answer. ApplyRuleBasedLimitations_R66171 routes by series ID to
' R88532 or R88533. Every rule ends with an IsFrench or IsEnglish custom condition. That condition
' is computed lazily the first time any rule reaches it, stored on winProps through the CFNotSet_
' flags, and reused by later rules in both methods. Rules run in sequence and never stop one
' another.
Imports WeltaRia.Interface
Imports WeltaRia.Common
Imports WeltaRia.CommonLibrary
Imports System.Data.SqlClient

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

#Region " Rule Based Limitations "

#Region " WindowGroup.Limitations, @Type='WindowGroup' "

    ''' <summary>
    ''' Runs eight independent rules against one window, and each block recomputes ruleApplies from
    ''' scratch. The first four apply when the panel answer is neither Center Panel Operating Left
    ''' nor Right. They are split by French versus English and by whether the internal-only answer
    ''' is Yes. The last four cover the two center-panel answers, using a second branch so that
    ''' either Left or Right can satisfy the same rule.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R88523(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        
        ' Reassigned by each rule that fires; nothing reads it after that rule's own Add, so it
        ' never needs resetting between rules.
        Dim parmLimitation As Limitations
        
        ' Strict comparison, so a width of exactly 173.9375 does not trigger this rule. The higher
        ' threshold goes with an internal-only answer of Yes; the not-Yes counterpart below uses
        ' 138.3125.
        Dim ruleApplies As Boolean = winProps.DV84_FrameWidthValue > 173.9375
        ' Each exclusion also requires the operating-panel question to be visible, so a hidden
        ' question makes the rule fail even when its answer differs from both center-panel values.
        ' AndAlso stops at the first false term, so IsVisible is not called once the width test
        ' has failed.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ' Only the literal answer Yes selects this rule; any other answer falls to the not-Yes
        ' rule below with the lower threshold.
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            ' The language check is deferred until every cheaper condition has passed.
            ' CFNotSet_IsFrench marks that CF_IsFrench has not yet been computed for this window.
            ' After CustomCondition runs, the flag is cleared, so later rules here and in R88532
            ' read the stored result instead of calling CustomCondition again. If CustomCondition
            ' throws, the flag stays set.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ' Reached only when the earlier conditions held, so ruleApplies becomes the language
            ' result alone; when they failed, it stays False and the cache is left untouched.
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            ' Every rule here builds a Notice of type Operating with winProps.D38_FrameWidthFree
            ' as the last argument; only the message getter differs, here GetRuleMessage_88524.
            parmLimitation = CreateLimitation(GetRuleMessage_88524, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            ' Ties the notice to the operating-panel and internal-only questions whose answers
            ' decided it.
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            ' Contains is checked first, so a limitation equal to one already in the list, whether
            ' added earlier in this call or elsewhere, is not added twice; equality is whatever
            ' the Limitations type defines.
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 138.3125
        ' Same panel exclusions as the first rule, but with the lower 138.3125 threshold. Example:
        ' a width of 150 with an answer other than Yes passes here, while the Yes rule at 173.9375
        ' would not.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ' Complement of the first rule's Yes test, so for a given window at most one of these two
        ' French rules can fire.
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88525, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 173.9375
        ' Repeats the first rule's width and answer conditions with the English check instead of
        ' French, leading to GetRuleMessage_88526.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            ' If the French rules above never reached their language check, this is where
            ' CF_IsEnglish is first computed; the two flags are cached independently.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88526, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 138.3125
        ' English counterpart of the second rule, with the 138.3125 threshold and the not-Yes
        ' answer.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88527, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 142.375
        ' Center-panel rules use two branches: this one tests the answer Left, and if it fails for
        ' any reason the next branch retests every condition with the answer Right. Example: width
        ' 150, Center Panel Operating Left, internal-only not Yes. Since 150 > 142.375 and the
        ' answer is Left, only the French check remains; if it is True, GetRuleMessage_88528 is
        ' used and the Right branch is skipped.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        ' Entered both when the Left conditions failed and when they passed but the language
        ' result was False. In the second case the Right test fails because the answer is Left, so
        ' the result stays False. The language value then comes from the cache, so CustomCondition
        ' is not called again.
        If Not ruleApplies Then
            ruleApplies = winProps.DV84_FrameWidthValue > 142.375
            ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
            ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        ' ruleApplies holds the outcome of whichever branch ran last, so at most one notice is
        ' added for either center-panel answer.
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88528, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 178.125
        ' Same two-branch shape with the higher 178.125 threshold for an internal-only answer of
        ' Yes. Example: width 180 with Center Panel Operating Right and Yes. This Left branch
        ' fails on the answer; the Right branch then passes (180 > 178.125), and the French result
        ' decides GetRuleMessage_88529.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.DV84_FrameWidthValue > 178.125
            ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
            ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88529, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 178.125
        ' English version of the preceding rule; a width of exactly 178.125 fails because the
        ' comparison is strict.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.DV84_FrameWidthValue > 178.125
            ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
            ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88530, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.DV84_FrameWidthValue > 142.375
        ' English version of the 142.375 not-Yes center-panel rule and the last rule of the
        ' method, leading to GetRuleMessage_88531.
        ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.DV84_FrameWidthValue > 142.375
            ruleApplies = ruleApplies AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView)
            ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_88531, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

    End Sub

#End Region

#Region " SQLScript WindowGroup.ApplyRuleBasedLimitations, @Type='WindowGroup' "

    ''' <summary>
    ''' Chooses which series-specific rule set runs. The two ID lists share no value, so at most one
    ''' of R88532 and R88533 runs per call, and a series in neither list gets no limitation from
    ''' this method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R66171(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 6) Then
            ApplyRuleBasedLimitations_R88532(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        End If

        If (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            ApplyRuleBasedLimitations_R88533(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        End If
    End Sub

    ''' <summary>
    ''' Four rules for the series routed here from R66171, split by French versus English and by the
    ''' internal-only answer. Unlike R88523, they ignore the operating-panel answer. Both languages
    ''' share the 138.1875 not-Yes threshold, but for Yes French uses 186.9375 and English uses
    ''' 185.9375.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R88532(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        
        Dim parmLimitation As Limitations
        
        ' Each rule first excludes series IDs 1 and 18; AndAlso skips the width test when either
        ' exclusion fails.
        Dim ruleApplies As Boolean = winProps.iSeriesID <> 1
        ' Strict greater-than, so a width of exactly 138.1875 does not trigger. Example: width 140
        ' with an answer other than Yes passes here, leaving only the French check that selects
        ' GetRuleMessage_66170.
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV84_FrameWidthValue > 138.1875
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_66170, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            ' Only the internal-only question is attached, since these rules never read the
            ' operating-panel answer.
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.iSeriesID <> 1
        ' Example of the differing Yes thresholds: width 186.5 with Yes fails this French rule
        ' (186.5 is not above 186.9375) but passes the English rule below (186.5 > 185.9375).
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV84_FrameWidthValue > 186.9375
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_86716, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.iSeriesID <> 1
        ' English counterpart of the first rule, reusing the 138.1875 threshold; CF_IsEnglish may
        ' already be cached from R88523 for this window.
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV84_FrameWidthValue > 138.1875
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_57866, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

        ' -----------------------------------

        ruleApplies = winProps.iSeriesID <> 1
        ' The English Yes threshold is one unit below the French one at 186.9375, so widths
        ' between the two reach only this rule.
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV84_FrameWidthValue > 185.9375
        ruleApplies = ruleApplies AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            parmLimitation = CreateLimitation(GetRuleMessage_86715, CType(LimitationLevels.Notice, LimitationLevels), CType(LimitationTypes.Operating, LimitationTypes), winProps.D38_FrameWidthFree)
            parmLimitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
            ' The same duplicate guard as every other rule: add only if no equal limitation is
            ' already listed.
            If Not SourceCommon.LimitationErrors.Contains(parmLimitation) Then SourceCommon.LimitationErrors.Add(parmLimitation)
        End If

    End Sub

#End Region

#End Region

End Class
