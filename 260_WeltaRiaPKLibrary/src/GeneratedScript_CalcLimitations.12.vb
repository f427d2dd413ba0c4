' Evaluates configuration rules for one window and records any resulting limitations (conflict
' errors or implied information) in SourceCommon.LimitationErrors. Every rule method receives the
' same six property bundles, and either adds limitations directly or calls further rule methods
' when a gating condition holds, so control flows as a tree from a parent rule into its children.
' Language checks go through CustomCondition and are memoized on winProps: the CFNotSet flag is
' cleared after the first evaluation, and later rules on the same window reuse the stored result.
' Before adding an entry, each rule checks Contains so that overlapping rules do not list the same
' limitation twice.
Imports WeltaRia.GlobalFunctions
Imports LT = WeltaRia.LimitationTypes
Imports LL = WeltaRia.LimitationLevels

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    ''' <summary>
    ''' This is a gate rule. It runs R90091 only when the lock color answer is one of three
    ''' black-exterior/white-interior variants and the lock color question is visible. Otherwise it
    ''' records nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R90090(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' The string comparison comes first in each pair, so IsVisible is called only when the
        ' answer matches. An answer that matches none of the three leaves the rule silent.
        If (winProps.QV97_Hardware_LockColorAnswer = "Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
                OrElse (winProps.QV97_Hardware_LockColorAnswer = "Euro Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
                OrElse (winProps.QV97_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) Then
            ApplyRuleBasedLimitations_R90091(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        End If
    End Sub

    ''' <summary>
    ''' Reports a conflict when an interior-affecting color choice is combined with the window's
    ''' language condition. It does this once for English and once for French, each with its own
    ''' message.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R90091(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        Dim cpqLocal1 As Limitations
        Dim cpqCond As Boolean
        ' Four candidate conditions are tried in turn: black interior aluminum base color, or a
        ' paint answer of interior, same or different. Each is ANDed with IsEnglish, and later
        ' ones are tried only while cpqCond is still False. The whole chain therefore acts as an
        ' OR of (condition And IsEnglish).
        cpqCond = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor))
        If cpqCond Then
            ' The English custom condition is evaluated at most once per window. After the first
            ' call the result is stored in CF_IsEnglish and the NotSet flag is cleared, so the
            ' repeated blocks below and other rules read the stored value. It is also computed
            ' only when a color condition matched, so a window with none of these answers never
            ' invokes CustomCondition here.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            cpqCond = winProps.CF_IsEnglish
        End If
        ' Example: the base color is not black, the paint answer is "Interior" and IsEnglish is
        ' True. The first test yields False, this block yields True, and the remaining two blocks
        ' are skipped. If a condition matched but IsEnglish was False, the later blocks also end
        ' False because they read the same memoized flag.
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        If cpqCond Then
            ' The limitation is anchored to the paint question but lists both the paint and base
            ' color questions as its sources, so either answer can be shown as the cause.
            cpqLocal1 = CreateLimitation(GetRuleMessage_90089(), LL.ConflictError, LT.generic, winProps.Q16_ColorFinish_Paint)
            cpqLocal1.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint, winProps.Q92_BaseColor_InteriorAluminumBaseColor})
            ' Deduplication relies on Contains, so a limitation equal to one already recorded by
            ' an earlier rule is not added again.
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
        ' cpqCond is recomputed from scratch for the French check, so the English result above
        ' does not carry over. Both messages are added if both custom conditions return True.
        cpqCond = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor))
        If cpqCond Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            cpqCond = winProps.CF_IsFrench
        End If
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint))
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        ' Uses the same conflict level, anchor question and source questions as the English case;
        ' only the message differs.
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_90092(), LL.ConflictError, LT.generic, winProps.Q16_ColorFinish_Paint)
            cpqLocal1.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint, winProps.Q92_BaseColor_InteriorAluminumBaseColor})
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
    End Sub

    ''' <summary>
    ''' Adds informational limitations on the unit type assembly question for whichever language
    ''' conditions hold, with no other precondition. Both language flags are evaluated
    ''' unconditionally, so after this rule runs both are memoized on winProps.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R73382(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        Dim cpqLocal1 As Limitations
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If
        ' The English and French checks are independent, so a window for which both custom
        ' conditions return True gets two entries.
        If winProps.CF_IsEnglish Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_73381(), LL.impliedinfo, LT.generic, winProps.Q107_UnitType_Assembly)
            cpqLocal1.SetSourceWindowQuestions(New Question() {winProps.Q107_UnitType_Assembly})
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsFrench = False
        End If
        If winProps.CF_IsFrench Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_73383(), LL.impliedinfo, LT.generic, winProps.Q107_UnitType_Assembly)
            cpqLocal1.SetSourceWindowQuestions(New Question() {winProps.Q107_UnitType_Assembly})
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
    End Sub

    ''' <summary>
    ''' Flags a conflict on the glass type question whenever the glass type answer is one of the
    ''' listed values. The comparison is exact and case-sensitive, so any other spelling or an empty
    ''' answer adds nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R90586(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        Dim cpqLocal1 As Limitations
        If (winProps.QV95_Glass_GlassTypeAnswer = "Clear" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Low-E/Argon" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Clear" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Grey" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Bronze" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" OrElse _
            winProps.QV95_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_90585(), LL.ConflictError, LT.generic, winProps.Q47_Glass_GlassType)
            cpqLocal1.SetSourceWindowQuestions(New Question() {winProps.Q47_Glass_GlassType})
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
    End Sub

    ''' <summary>
    ''' Calls nested rules chosen by product type, then adds frame-width information messages chosen
    ''' by series and language.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R58518(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        Dim cpqLocal1 As Limitations
        Dim cpqCond As Boolean
        ' The first call tests the window set's type, while the next two test the window's own
        ' type, so these calls are independent and more than one can run. They run before the
        ' width checks, so any language flags they evaluate are already memoized when the checks
        ' below read them.
        If (wsProps.iWSPType = 24) Then ApplyRuleBasedLimitations_R66168(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        If (winProps.iPType = 25) Then ApplyRuleBasedLimitations_R66169(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        If (winProps.iPType = 26) Then ApplyRuleBasedLimitations_R66171(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

        ' Series 4 and 5 use a width threshold of 50.0 and are ORed together for the English
        ' message. The comparison is strict, so a width of exactly 50.0 adds nothing.
        cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV84_FrameWidthValue > 50.0!)
        If cpqCond Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            cpqCond = winProps.CF_IsEnglish
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV84_FrameWidthValue > 50.0!)
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        ' Unlike the color rules, this limitation sets no source questions; it references only the
        ' free frame width question.
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_60258(), LL.impliedinfo, LT.generic, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If

        ' Series 19, 6 and 2 share a higher threshold of 50.25. Example: with iPType 27, series 19
        ' at width 50.1 fails here, while series 4 at the same width passes the 50.0 check above.
        cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
        If cpqCond Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            cpqCond = winProps.CF_IsEnglish
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 6 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
            If cpqCond Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                cpqCond = winProps.CF_IsEnglish
            End If
        End If
        ' Each series group and language pair has its own message, so one window can receive up to
        ' four width messages in total.
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_60260(), LL.impliedinfo, LT.generic, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If

        ' The French checks repeat the same series numbers and thresholds as the English ones,
        ' reading the French flag instead.
        cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
        If cpqCond Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            cpqCond = winProps.CF_IsFrench
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 6 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV84_FrameWidthValue > 50.25!)
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_60261(), LL.impliedinfo, LT.generic, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If

        ' The French check for series 4 and 5 comes after the 50.25 group. Entries for French are
        ' therefore appended in the opposite order from English.
        cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV84_FrameWidthValue > 50.0!)
        If cpqCond Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            cpqCond = winProps.CF_IsFrench
        End If
        If Not cpqCond Then
            cpqCond = (winProps.iPType = 27 AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV84_FrameWidthValue > 50.0!)
            If cpqCond Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                cpqCond = winProps.CF_IsFrench
            End If
        End If
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_60259(), LL.impliedinfo, LT.generic, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
    End Sub

    ''' <summary>
    ''' Adds frame height information for sliding product types before a cutoff date, then calls
    ''' series-specific rules.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R66168(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        Dim cpqLocal1 As Limitations
        Dim cpqCond As Boolean
        ' Every part must hold: the series ID is neither 1 nor 18, the product type name contains
        ' "Sliding" in any letter case, the effective or current date is before the fixed cutoff,
        ' and the frame height is strictly above 81.1875. The null/empty test guards the IndexOf
        ' call. DirectCast requires the running instance to be a VSAPKLibrary and throws
        ' InvalidCastException otherwise.
        cpqCond = (winProps.iSeriesID <> 1 AndAlso _
            winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
            DirectCast(Me, VSAPKLibrary).DataAccess.EffectiveOrCurrentDate < #12/1/2013# AndAlso _
            winProps.DV1_FrameHeightValue > 81.1875!)
        ' The English custom condition is consulted only when the window-level condition holds, so
        ' windows that fail it skip the language check entirely.
        If cpqCond Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            cpqCond = winProps.CF_IsEnglish
        End If
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_57864(), LL.impliedinfo, LT.generic, winProps.D1_FrameHeightFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
        ' The same condition is recomputed for the French message because cpqCond was overwritten
        ' by the English result above.
        cpqCond = (winProps.iSeriesID <> 1 AndAlso _
            winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
            DirectCast(Me, VSAPKLibrary).DataAccess.EffectiveOrCurrentDate < #12/1/2013# AndAlso _
            winProps.DV1_FrameHeightValue > 81.1875!)
        If cpqCond Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            cpqCond = winProps.CF_IsFrench
        End If
        ' A window can receive both the English and the French height message if both custom
        ' conditions return True.
        If cpqCond Then
            cpqLocal1 = CreateLimitation(GetRuleMessage_58515(), LL.impliedinfo, LT.generic, winProps.D1_FrameHeightFree)
            If Not SourceCommon.LimitationErrors.Contains(cpqLocal1) Then SourceCommon.LimitationErrors.Add(cpqLocal1)
        End If
        ' The series checks run after the height messages and use disjoint groups (21/22, 5/4/6,
        ' 24/23, 2/19), so at most one nested rule runs for any window.
        If winProps.iSeriesID = 21 OrElse _
            winProps.iSeriesID = 22 Then ApplyRuleBasedLimitations_R88509(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        If winProps.iSeriesID = 5 OrElse _
            winProps.iSeriesID = 4 OrElse _
            winProps.iSeriesID = 6 Then ApplyRuleBasedLimitations_R80495(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        If winProps.iSeriesID = 24 OrElse _
            winProps.iSeriesID = 23 Then ApplyRuleBasedLimitations_R88512(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
        If winProps.iSeriesID = 2 OrElse _
            winProps.iSeriesID = 19 Then ApplyRuleBasedLimitations_R80492(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)

    End Sub


End Class
