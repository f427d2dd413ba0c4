' Raises product-level frame-width limitations for one window against eight width thresholds. Each
' rule depends on the exterior-view operating-panel answer, the show-additional-options answer and
' a lazily evaluated IsFrench or IsEnglish custom condition. The condition results are cached on
' winProps through paired CF_/CFNotSet_ fields, so CustomCondition runs at most once per window
' for each name within this method. Each rule has two blocks: the first evaluates the custom
' condition only if the rule's other tests pass, and the second re-tests the guard with the cached
' flag. When the second block matches, it creates a limitation and appends it to
' SourceCommon.LimitationErrors unless an equal one is already there.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.CommonLibrary.Constants
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface.RuleInterface
Imports WeltaRia.Interface.Constants
Imports WeltaRia.ClassLibrary
Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    ''' <summary>
    ''' Checks one window against eight rules. Non-center panels use limits of 138.4375 when the
    ''' additional-options answer is anything but "Yes" and 174.0625 when it is "Yes";
    ''' center-operating panels use 142.5 and 178.25 for the same two cases. Every width test is
    ''' strict, so a width exactly at a limit raises nothing. Several rules can fire for the same
    ''' window, one per language.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R67112(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Reused holder for each limitation built below; it is only assigned inside a matching
        ' rule, so it is never read unset.
        Dim clt As WeltaRia.Limitations
        ' Rule guard: non-center panel (neither operating-left nor operating-right), visible panel
        ' question, options answer "Yes", width above 174.0625. For example, a width of 180
        ' passes, but 170 does not, even though 170 would pass the 138.4375 rule used when the
        ' answer is not "Yes".
        If winProps.DV84_FrameWidthValue > 174.0625 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' CFNotSet_IsFrench is true until the condition has been computed for this window.
            ' Clearing it after the call makes every later French block reuse CF_IsFrench instead
            ' of calling CustomCondition again.
            If winProps.CFNotSet_IsFrench Then
                ' The custom condition receives the window group, wrap, window set and window
                ' together, so it can judge the window in its full context.
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' Same guard as the block above, now also requiring the cached French result. It must come
        ' after the evaluation block, or it would read a flag that has not been computed in this
        ' pass.
        If winProps.DV84_FrameWidthValue > 174.0625 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsFrench Then
            ' Builds the limitation at product level with type Both, tied to the frame-width item,
            ' using the rule's message.
            clt = CreateLimitation(GetRuleMessage_66173, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            ' Records the two questions this rule depends on, so the limitation can be traced back
            ' to the operating-panel and additional-options answers.
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            ' ArrayList.Contains compares with the object's Equals, so whether a separately
            ' created but similar limitation counts as a duplicate depends on how Limitations
            ' defines equality.
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' Lower non-center limit used when the options answer is anything other than "Yes". A
        ' width of 150 with answer "No" passes here, while the same width with "Yes" passes
        ' neither non-center rule.
        If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            ' Shares the French cache with the first block: if that block already computed the
            ' condition, nothing is called here. Only one of the two guards can hold, because they
            ' need opposite options answers.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' French limitation for the lower non-center limit. It uses its own message, distinct from
        ' the "Yes" case.
        If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsFrench Then
            ' Same level, type and width item as the other rules; only the message identifies
            ' which threshold and language fired.
            clt = CreateLimitation(GetRuleMessage_86722, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' English counterpart of the first rule, with the same 174.0625 limit and "Yes" answer. It
        ' evaluates the separate IsEnglish cache, so a window can get both a French and an English
        ' limitation if both conditions hold.
        If winProps.DV84_FrameWidthValue > 174.0625 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' First English evaluation for this window; the later English blocks read CF_IsEnglish
            ' once this flag is cleared.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' Raises the English message for non-center panels above 174.0625 when the options answer
        ' is "Yes".
        If winProps.DV84_FrameWidthValue > 174.0625 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsEnglish Then
            ' Message for the English, non-center, "Yes" case.
            clt = CreateLimitation(GetRuleMessage_86721, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' English counterpart of the 138.4375 rule; the guard holds only when the options answer
        ' is not "Yes".
        If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' Raises the English limitation for non-center panels above 138.4375.
        If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsEnglish Then
            ' Message for the English, non-center, not-"Yes" case.
            clt = CreateLimitation(GetRuleMessage_66174, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' Center-operating-left panel with a width above 142.5 and an options answer other than
        ' "Yes". The operating-right case is tested separately below, and both share the French
        ' cache.
        If winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' Center-operating-right variant of the guard above, with the same 142.5 limit.
        If winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' Either center side satisfies this rule, so both sides produce the same message. The
        ' panel answer can match only one side, so at most one branch is true. For example, a
        ' width of 150, "Center Panel Operating Left", answer "No" and IsFrench true take the
        ' first branch.
        If (winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsFrench) OrElse _
    (winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsFrench) Then
            ' Shared French message for both center-operating sides at the 142.5 limit.
            clt = CreateLimitation(GetRuleMessage_66594, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' Center-operating-left panel when the options answer is "Yes"; the limit rises to 178.25.
        ' A width of 175 passes the 142.5 test but not this one, so it raises nothing when the
        ' answer is "Yes".
        If winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' Center-operating-right counterpart of the 178.25 French guard.
        If winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
        End If

        ' French limitation for either center side above 178.25 with the "Yes" answer.
        If (winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsFrench) OrElse _
    (winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsFrench) Then
            ' Message for French, center panel, "Yes" answer.
            clt = CreateLimitation(GetRuleMessage_86724, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' English evaluation for center-operating-left above 178.25 with "Yes". It runs only if no
        ' earlier English block has already computed the condition.
        If winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' Center-operating-right variant for the English 178.25 rule.
        If winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' English limitation for either center side above 178.25 when the options answer is "Yes".
        If (winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsEnglish) OrElse _
    (winProps.DV84_FrameWidthValue > 178.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso _
    winProps.CF_IsEnglish) Then
            ' Message for English, center panel, "Yes" answer.
            clt = CreateLimitation(GetRuleMessage_86723, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

        ' English evaluation for center-operating-left above 142.5 when the options answer is not
        ' "Yes".
        If winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' Center-operating-right variant of the English 142.5 guard.
        If winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
        End If

        ' Final rule: English limitation for either center side above 142.5 when the answer is not
        ' "Yes". For example, a width of 150 with "Center Panel Operating Right", answer "No" and
        ' IsEnglish true takes the second branch.
        If (winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsEnglish) OrElse _
    (winProps.DV84_FrameWidthValue > 142.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
    IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso _
    winProps.CF_IsEnglish) Then
            ' Message for English, center panel, not-"Yes" answer.
            clt = CreateLimitation(GetRuleMessage_66595, LimitationLevels.Product, LimitationTypes.Both, winProps.D38_FrameWidthFree)
            clt.SetSourceWindowQuestions( _
              winProps.Q108_UnitType_OperatingPanelExteriorView, _
              winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            ' Appends the limitation only when no equal entry exists, so repeated runs over the
            ' same window do not stack identical errors.
            If Not CType(SourceCommon.LimitationErrors, ArrayList).Contains(clt) Then
                CType(SourceCommon.LimitationErrors, ArrayList).Add(clt)
            End If
        End If

    End Sub

End Class
