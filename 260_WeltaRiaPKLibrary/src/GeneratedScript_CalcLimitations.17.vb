' Evaluates size rules for one window and records a limitation message for each rule the window
' breaks. Each rule method reads measurements and answers from the window's WindowInfo_LIM and
' tests a product type or series and a strict width or height threshold. Only when a test holds
' does it resolve the IsFrench or IsEnglish custom condition, which decides whether a message is
' raised and which one. Resolved conditions are cached on the window info through the CF_ and
' CFNotSet_ fields, so once one method has resolved a condition, later methods reuse the stored
' result. Hits are appended to SourceCommon.LimitationErrors unless an equal entry is already
' there, and some rule methods hand off to narrower sub-rules chosen by product type or series.
Imports System
Imports WeltaRia.PKLibrary.NonCustomized_Methods
Imports WeltaRia.PKLibrary.PKConstants
Imports System.Math
Imports System.Int16
Imports System.Int32
Imports System.Int64
Imports System.Byte
Imports System.Type
Imports System.Enum
Imports System.Double
Imports System.String
Imports System.Single

Imports CURRENT_SAMPLED_VERSION = WeltaRia.PKLibrary._50510
Imports WeltaRia.PKLibrary.PK_Overrides
Imports WeltaRia.PKLibrary.PK_CustomConditions
Imports WeltaRia.PKLibrary.PK_Others


Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

#Region "Rule-Based Limitations"

#Region "Rule default function code"

    ''' <summary>
    ''' Frame width rules for the R88533 group. The series test picks one of two sub-rule methods
    ''' for the lower width limit, then this method itself checks the upper limit that applies when
    ''' the internal-only options question is answered Yes.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R88533(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        ' AndAlso binds tighter than OrElse in VB, so this reads (VinylSliding and series 21) or
        ' (VinylSliding and series 22). Any other product type, or a vinyl slider of another
        ' series, falls through to the next test.
        If winProps.iPType = ProductTypes.VinylSliding AndAlso _
                winProps.iSeriesID = 21 OrElse _
            winProps.iPType = ProductTypes.VinylSliding AndAlso _
                winProps.iSeriesID = 22 Then
            ' All six info objects are passed on unchanged, so the sub-rule reads and updates the
            ' same cached conditions on winProps.
            Call ApplyRuleBasedLimitations_R89349(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        End If
        ' Read with AndAlso binding first, this is: not VinylSliding, or VinylSliding with a
        ' series other than 21 and 22. That is exactly the negation of the test above, so each
        ' call runs precisely one of R89349 and R89350. For example, a vinyl slider of series 21
        ' goes to R89349, while series 30 or any aluminum slider goes to R89350.
        If Not (winProps.iPType = ProductTypes.VinylSliding) OrElse _
            Not (winProps.iSeriesID = 21) AndAlso winProps.iPType = ProductTypes.VinylSliding AndAlso _
            Not (winProps.iSeriesID = 22) Then
            Call ApplyRuleBasedLimitations_R89350(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        End If
        ' Upper limit for units whose internal-only options answer is Yes. The comparison is
        ' strict, so a width of exactly 186.8125 passes and 186.875 is flagged. Combined with the
        ' sub-rules, a width of 150 is flagged when the answer is anything but Yes and accepted
        ' when it is Yes.
        If winProps.DV84_FrameWidthValue > 186.8125! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' The custom condition is resolved only once the width test already holds, and only
            ' once per window info. CFNotSet_IsFrench stays True until the first evaluation, after
            ' which CF_IsFrench holds the result for this and every later rule method.
            If winProps.CFNotSet_IsFrench Then
                ' Passes the window to the named condition together with its group, wrap and
                ' window set.
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                ' The limitation is raised at window level and tied to
                ' winProps.D38_FrameWidthFree, the width entry, as are all the width rules in this
                ' file.
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_88535(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                ' Registers the internal-only options question as a source of this limitation,
                ' since its answer is part of the rule's condition. The rules in R58514 and R58511
                ' do not test that answer and do not take this step.
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                ' Contains uses the equality defined for Limitations. If an equal entry is already
                ' in the list, nothing is added, so repeated hits do not produce duplicate
                ' messages.
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' The English check repeats the same width and answer test as an independent block. A
        ' window for which both IsFrench and IsEnglish hold therefore receives both messages.
        If winProps.DV84_FrameWidthValue > 186.8125! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_88537(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lower width limit for vinyl sliders of series 21 or 22, reached only through R88533. A width
    ''' above 138.0625 with any answer other than Yes yields the French or English message. The Yes
    ''' case is left to the 186.8125 check in R88533.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R89349(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' In VB an answer of Nothing compares equal to an empty string, so an unanswered question
        ' also counts as not Yes and takes this lower limit.
        If winProps.DV84_FrameWidthValue > 138.0625! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_88534(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If winProps.DV84_FrameWidthValue > 138.0625! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_88536(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same width and answer test as R89349, applied to every window that is not a series 21 or 22
    ''' vinyl slider. It differs only in the message numbers it attaches.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R89350(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' 138.0625 is 138 plus 1/16, which a Single stores exactly, so the threshold literal
        ' itself carries no rounding into the strict comparison.
        If winProps.DV84_FrameWidthValue > 138.0625! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_89351(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Reuses the IsEnglish result if an earlier rule on this window already cached it;
        ' otherwise it is evaluated here for the first time.
        If winProps.DV84_FrameWidthValue > 138.0625! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_89352(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-material width limits for sliding windows: vinyl above 138.4375, aluminum above 122.125
    ''' and wood above 83.375, each raising an English or French message. None of these blocks test
    ''' the internal-only options answer, so no source question is attached to the limitations they
    ''' create.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R58514(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Example: a vinyl slider 140 wide is flagged here. An aluminum slider of the same width
        ' fails this type test and is caught by the 122.125 block below instead.
        If winProps.iPType = ProductTypes.VinylSliding AndAlso winProps.DV84_FrameWidthValue > 138.4375! Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_66175(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' For vinyl the English block runs before the French one; for aluminum and wood it runs
        ' after. The order only decides which custom condition is resolved first when neither has
        ' been cached yet.
        If winProps.iPType = ProductTypes.VinylSliding AndAlso winProps.DV84_FrameWidthValue > 138.4375! Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_66176(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Aluminum limit: a width of 122.125 exactly is accepted, 122.25 is flagged.
        If winProps.iPType = ProductTypes.AluminumSliding AndAlso winProps.DV84_FrameWidthValue > 122.125! Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58417(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If winProps.iPType = ProductTypes.AluminumSliding AndAlso winProps.DV84_FrameWidthValue > 122.125! Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58418(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Wood has the lowest limit here: a width of 84 is flagged, while 83.375 exactly is not.
        If winProps.iPType = ProductTypes.WoodSliding AndAlso winProps.DV84_FrameWidthValue > 83.375! Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58513(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If winProps.iPType = ProductTypes.WoodSliding AndAlso winProps.DV84_FrameWidthValue > 83.375! Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58512(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Frame height rule for any product whose type name contains Sliding, followed by a hand-off
    ''' to a width sub-rule for each of the three sliding product types. The height messages are
    ''' tied to the frame height entry, D1_FrameHeightFree, rather than to the width.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R58511(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' The IsNullOrEmpty test must come first: AndAlso short-circuits, so IndexOf is never
        ' called on a Nothing type name. The match ignores case and accepts the word at any
        ' position in the string.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
            winProps.DV1_FrameHeightValue > 95.1875! Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                ' A height above 95.1875 is flagged; exactly 95.1875 is accepted.
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58423(), LimitationLevels.Window, LimitationTypes.KV, winProps.D1_FrameHeightFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
            winProps.DV1_FrameHeightValue > 95.1875! Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58422(), LimitationLevels.Window, LimitationTypes.KV, winProps.D1_FrameHeightFree)
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' The sub-rules are chosen by the enumerated iPType, not by the string test above. A
        ' product whose name contains Sliding but whose iPType is none of these three types gets
        ' only the height check.
        If winProps.iPType = ProductTypes.VinylSliding Then
            Call ApplyRuleBasedLimitations_R86711(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        End If
        If winProps.iPType = ProductTypes.AluminumSliding Then
            Call ApplyRuleBasedLimitations_R86712(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        End If
        If winProps.iPType = ProductTypes.WoodSliding Then
            Call ApplyRuleBasedLimitations_R86713(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        End If
    End Sub

    ''' <summary>
    ''' Vinyl slider width rule with two limits chosen by the internal-only options answer: above
    ''' 138.5 when the answer is not Yes, and above 191.5 when it is.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub ApplyRuleBasedLimitations_R86711(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Worked example: width 150 with answer No exceeds 138.5 and raises message 58421 or
        ' 58420. Width 150 with answer Yes stays under 191.5 and raises nothing. Width 200 with
        ' answer Yes raises 84674 or 84675.
        If winProps.DV84_FrameWidthValue > 138.5! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58421(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' The two answer tests exclude each other, so for each language at most one of the two
        ' limits can apply on a given call.
        If winProps.DV84_FrameWidthValue > 191.5! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            If winProps.CF_IsFrench Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_84674(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If winProps.DV84_FrameWidthValue > 138.5! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_58420(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Uses the same cached IsEnglish result as the 138.5 block above, so switching thresholds
        ' does not cause a second evaluation of the condition.
        If winProps.DV84_FrameWidthValue > 191.5! AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            If winProps.CF_IsEnglish Then
                Dim limitation As Limitations = CreateLimitation(GetRuleMessage_84675(), LimitationLevels.Window, LimitationTypes.KV, winProps.D38_FrameWidthFree)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
                If (Not SourceCommon.LimitationErrors.Contains(limitation)) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

#End Region

#End Region

End Class
