' Checks a window's answers to the lock colour, mortise-handle paint and exterior aluminium base
' colour questions, and adds a Critical constraining limitation to SourceCommon.LimitationErrors
' for each combination a rule rejects. Each rule method tests the answer text and whether the
' questions involved are visible, then gates the result on a custom condition named IsEnglish or
' IsFrench. CustomCondition runs only while the matching CFNotSet flag on winProps is True. The
' result is then cached in winProps and the flag is cleared, so later checks on the same
' WindowInfo_LIM in these methods reuse it. The blocks within a method are separate If statements,
' so one call can add several limitations.
Imports WeltaRia.PK25
Imports ZALDETIA.DataAccess
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations


    ''' <summary>
    ''' Rejects an unpainted mortise handle unless the lock colour is one of the three
    ''' brown-exterior options. It raises message 90237 when IsEnglish holds and 90238 when IsFrench
    ''' holds, and both can be raised in one call if both conditions are true.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R90236(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        Dim limitation As Limitations
        ' Every IsVisible term tests one of the same two questions, so the test reduces to this:
        ' both questions visible, handle answer exactly "No", and lock answer none of the three
        ' brown strings. For example, lock "Brushed Chrome" with handle "No" passes, while "Euro
        ' Brown Ext White Int" does not. A hidden question makes the rule silent.
        If (winProps.QV97_Hardware_LockColorAnswer <> "Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle) Then

            ' The flag is cleared only after CustomCondition returns. If the call throws, the next
            ' check tries again rather than reading a cached value that was never set.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                ' The limitation is anchored on the lock colour question, which is also listed
                ' first among its source questions; the handle question comes second as the other
                ' half of the conflict.
                limitation = CreateLimitation(GetRuleMessage_90237, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
                ' Contains uses the list's own equality test, so an entry equal to one already
                ' present is not added a second time. Whether two separately created limitations
                ' count as equal depends on Limitations itself.
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' This repeats the test above so that the French-gated message is decided independently of
        ' the English one.
        If (winProps.QV97_Hardware_LockColorAnswer <> "Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle) Then

            ' The French result has its own cache field and CFNotSet flag, separate from the
            ' English pair.
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If

            If winProps.CF_IsFrench Then
                limitation = CreateLimitation(GetRuleMessage_90238, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the white-interior lock colours when the handle is unpainted. A lock colour outside
    ''' the three white options is constrained on the lock question (90230 English, 90232 French). A
    ''' lock colour inside them is constrained on the handle question (90242 English, 90241 French).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R90231(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        Dim limitation As Limitations
        ' This reduces to: both questions visible, handle "No", and lock answer not any of the
        ' three white strings. Once the handle is "No" and both questions are visible, either this
        ' pair of blocks or the pair below that tests membership in the same three strings is
        ' true, never both.
        If (winProps.QV97_Hardware_LockColorAnswer <> "White ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle) Then

            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                limitation = CreateLimitation(GetRuleMessage_90230, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        If (winProps.QV97_Hardware_LockColorAnswer <> "White ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle) Then

            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If

            If winProps.CF_IsFrench Then
                limitation = CreateLimitation(GetRuleMessage_90232, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' The three OrElse branches differ only in the lock string, so this means both questions
        ' visible, handle "No", and lock answer one of the three white strings. Example: with lock
        ' "Contemporary White Ext White Int", handle "No" and both questions visible, the two
        ' blocks above are false and this one is true, so message 90242 is raised when IsEnglish
        ' holds.
        If ((winProps.QV97_Hardware_LockColorAnswer = "White ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) OrElse _
        ((winProps.QV97_Hardware_LockColorAnswer = "Contemporary White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) OrElse _
        ((winProps.QV97_Hardware_LockColorAnswer = "Euro White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) Then

            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                ' Unlike the two blocks above, here the handle question is the anchor and is
                ' listed first, with the lock question second.
                limitation = CreateLimitation(GetRuleMessage_90242, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q118_ColorFinish_PaintMortiseHandle)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q118_ColorFinish_PaintMortiseHandle, winProps.Q97_Hardware_LockColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' The condition is identical to the block above, but this block is gated on IsFrench and
        ' raises 90241 instead.
        If ((winProps.QV97_Hardware_LockColorAnswer = "White ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) OrElse _
        ((winProps.QV97_Hardware_LockColorAnswer = "Contemporary White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) OrElse _
        ((winProps.QV97_Hardware_LockColorAnswer = "Euro White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" _
        AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) Then

            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If

            If winProps.CF_IsFrench Then
                limitation = CreateLimitation(GetRuleMessage_90241, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q118_ColorFinish_PaintMortiseHandle)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q118_ColorFinish_PaintMortiseHandle, winProps.Q97_Hardware_LockColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Limits the lock colour to a set allowed for each exterior aluminium base colour. Only
    ''' IsEnglish gates these rules, so no French message comes from this method. The four
    ''' base-colour strings differ, so at most one block can fire per call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R81392(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        Dim limitation As Limitations
        ' Commercial Brown (A19) allows only the four brown and oil-rubbed-bronze lock options
        ' listed. Any other visible lock answer, for example "Brushed Chrome", raises 81391. The
        ' base-colour question must also be visible, so hiding it suppresses the rule.
        If (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" _
        AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Brown Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Oil Rubbed Bronze" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Oil Rubbed Bronze" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) Then

            ' An earlier rule method may already have filled IsEnglish on the same winProps. In
            ' that case CustomCondition is not called again here.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                limitation = CreateLimitation(GetRuleMessage_81391, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q91_BaseColor_ExteriorAluminumBaseColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Black (A23) allows only the two black lock options. Example: lock "Euro Black Ext White
        ' Int" passes silently, while "Euro Brown Ext White Int" raises 81393 when IsEnglish
        ' holds.
        If (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" _
        AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Black Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Black Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) Then

            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                limitation = CreateLimitation(GetRuleMessage_81393, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q91_BaseColor_ExteriorAluminumBaseColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' Base colour "Clear Anodized" allows only the three lock colours listed.
        If (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" _
        AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Brushed Chrome") _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro Satin Nickle") _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary Satin Nickle") Then

            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                ' Message 81395 is again anchored on the lock question, with the base-colour
                ' question as the second source.
                limitation = CreateLimitation(GetRuleMessage_81395, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q91_BaseColor_ExteriorAluminumBaseColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
        ' White #137 (Cream) allows only the Euro and Contemporary white-exterior lock options.
        ' Plain "White ext White Int", which the handle rules above accept as white, is not in
        ' this list, so it raises 81396 when IsEnglish holds.
        If (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" _
        AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Euro White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) _
        AndAlso (winProps.QV97_Hardware_LockColorAnswer <> "Contemporary White Ext White Int" _
        AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) Then

            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If

            If winProps.CF_IsEnglish Then
                limitation = CreateLimitation(GetRuleMessage_81396, LimitationLevels.Critical, LimitationTypes.Constrain, winProps.Q97_Hardware_LockColor)
                limitation.SetSourceWindowQuestions(New Question() {winProps.Q97_Hardware_LockColor, winProps.Q91_BaseColor_ExteriorAluminumBaseColor})
                If Not SourceCommon.LimitationErrors.Contains(limitation) Then SourceCommon.LimitationErrors.Add(limitation)
            End If
        End If
    End Sub


End Class
