' These post-answer rules control which glass questions and answers a window shows. Two rules hide
' the "Internal Blinds (Raise/Lower, TIlt)" glass type answer depending on series, door model,
' call sizes and frame sizes. A third rule checks the glazing method and glass type and, on a
' match, runs a fourth rule that shows Glass Purchasing, hides its PTOGlass answer for wide
' EclipseSC frames, and shows Glass Scrap Amount once a purchasing answer is chosen. Each rule ORs
' together groups of conditions, and a later group is tried only while the result is still false.
' The IsAssociatedWithCommon custom condition is cached on winProps, so all these rules share one
' evaluation.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.Interface.DrawingTool
Imports ZALDETIA.Interface.CompassConstraints
Imports ZALDETIA.Interface.GroupingConstraints
Imports ZALDETIA.User

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

#Region "GeneratedScript"

#Region "Auto Answer"

#End Region

#Region "Auto Answer Cleanup"

#End Region

#Region "Post Answer"

    ''' <summary>
    ''' Hides the Internal Blinds answer for Eclispe-related windows. The answer is only ever hidden
    ''' here and is never made visible again when no group matches.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88549(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The first group matches when the series is not Eclispe and the door model answer is none
        ' of Eclispe, Deluxe, Select, Pro or Extra. For example, a model of "Deluxe" makes this
        ' group false, so the next group is tried.
        Dim a As Boolean = Not ((winProps.iSeriesID = ProductSeries.EclispeSeries) OrElse (winProps.QV258_Garden_DoorModelAnswer = "Eclispe"))
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Deluxe")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Select")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Pro")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Extra")
        If Not a Then
            ' An Eclispe window with a positive call height matches unless its frame height is
            ' exactly 79.1875 or its sill is "All PVC Sill".
            a = (winProps.iSeriesID = ProductSeries.EclispeSeries) AndAlso (winProps.DV45_CallHeightValue > 0F)
            a = a AndAlso (winProps.DV16_FrameHeightValue <> 79.1875F)
            a = a AndAlso (winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill")
        End If
        If Not a Then
            ' This group compares iBasePType, not iPType, and needs both a positive call width and
            ' a frame wider than 70.375.
            a = (winProps.iBasePType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.EclispeSeries) AndAlso (winProps.DV43_CallWidthValue > 0F)
            a = a AndAlso (winProps.DV95_FrameWidthValue > 70.375F)
        End If
        If Not a Then
            a = (winProps.iBasePType = ProductTypes.EclipseSM) AndAlso (winProps.iSeriesID = ProductSeries.EclispeSeries) AndAlso (winProps.DV43_CallWidthValue < 0F)
        End If
        If Not a Then
            a = (winProps.iBasePType = ProductTypes.CommonExpansion_EC_EL) AndAlso (winProps.iSeriesID = ProductSeries.EclispeSeries)
        End If
        If Not a Then
            ' A negative call height matches only when the custom condition also holds for the
            ' source window.
            a = winProps.DV45_CallHeightValue < 0F
            If a Then
                ' The condition is computed only while CFNotSet is true, and then stored on
                ' winProps. This block, the call-width block below and the matching blocks in
                ' R88550 therefore reuse one result instead of calling CustomCondition again.
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            ' This is the same cached check as the call-height block, but it is reached through a
            ' negative call width.
            a = winProps.DV43_CallWidthValue < 0F
            If a Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            ' This is the PVC-sill counterpart of the group above. For example, an Eclispe window
            ' with a call height of 10, a frame height of 79.1875 and "All PVC Sill" fails that
            ' earlier group on its sill, but matches here because 79.1875 is not 79.5.
            a = (winProps.iSeriesID = ProductSeries.EclispeSeries) AndAlso (winProps.DV45_CallHeightValue > 0F)
            a = a AndAlso (winProps.DV16_FrameHeightValue <> 79.5F)
            a = a AndAlso (winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill")
        End If
        ' The null check skips windows that have no Glass Type question. In that case nothing is
        ' hidden or logged.
        If a AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Internal Blinds (Raise/Lower, TIlt)")
            ' The hide is recorded in the QA script history only when the app configuration allows
            ' viewing it.
            If CType(Me.ParadigmPlusAppConfig.CanViewQAScriptHistory, Boolean) Then SharedLibrary.AddQAScriptHistory(66557, "Glass", "Glass Type", "Internal Blinds (Raise/Lower, TIlt)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88550(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' This rule mirrors R88549 for the Legacy series. The first group matches when the series
        ' is not Legacy and the door model answer is none of Select, Pro, Extra, Deluxe or
        ' Eclispe.
        Dim a As Boolean = Not ((winProps.iSeriesID = ProductSeries.Legacy) OrElse (winProps.QV258_Garden_DoorModelAnswer = "Select"))
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Pro")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Extra")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Deluxe")
        a = a AndAlso (winProps.QV258_Garden_DoorModelAnswer <> "Eclispe")
        If Not a Then
            ' The width thresholds are the same as in R88549, but the series must be Legacy.
            a = (winProps.iBasePType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.Legacy) AndAlso (winProps.DV43_CallWidthValue > 0F)
            a = a AndAlso (winProps.DV95_FrameWidthValue > 70.375F)
        End If
        If Not a Then
            a = (winProps.iBasePType = ProductTypes.EclipseSM) AndAlso (winProps.iSeriesID = ProductSeries.Legacy) AndAlso (winProps.DV43_CallWidthValue < 0F)
        End If
        If Not a Then
            ' Because CFNotSet may already be false from an earlier rule, this block can use the
            ' cached answer without evaluating the condition again.
            a = winProps.DV45_CallHeightValue < 0F
            If a Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            a = winProps.DV43_CallWidthValue < 0F
            If a Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            ' A CommonExpansion_EC_EL Legacy window matches at any frame width except exactly
            ' 106.5.
            a = (winProps.iBasePType = ProductTypes.CommonExpansion_EC_EL) AndAlso (winProps.iSeriesID = ProductSeries.Legacy) AndAlso (winProps.DV95_FrameWidthValue <> 106.5F)
        End If
        If Not a Then
            ' Unlike the Eclispe rule, this group has no sill condition. Any Legacy window with a
            ' positive call height and a frame height other than 79.5 matches.
            a = (winProps.iSeriesID = ProductSeries.Legacy) AndAlso (winProps.DV45_CallHeightValue > 0F)
            a = a AndAlso (winProps.DV16_FrameHeightValue <> 79.5F)
        End If
        If a AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Internal Blinds (Raise/Lower, TIlt)")
            If CType(Me.ParadigmPlusAppConfig.CanViewQAScriptHistory, Boolean) Then SharedLibrary.AddQAScriptHistory(88551, "Glass", "Glass Type", "Internal Blinds (Raise/Lower, TIlt)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84885(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The glazing method "Laminated - Sealed Unit" qualifies on its own. "Double - Sealed
        ' Unit" qualifies only together with one of the eight glass types tested below. For
        ' example, Double with "Clear" matches, while Double with any other type leaves the rule
        ' false.
        Dim a As Boolean = (winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit")
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Low-E/Argon")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Clear")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Grey")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Bronze")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Grey, Low-E/Argon")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "Custom")
        End If
        If Not a Then
            a = (winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit")
            a = a AndAlso (winProps.QV18_Glass_GlassTypeAnswer = "LowE-PLUS")
        End If
        If a Then
            ' The purchasing and scrap rules run only through this call, so none of them act
            ' unless the glazing check matched.
            Call Me.WindowQuestionFiltering_R84886(SourceWindow, wrapProps, winProps, wsProps)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84886(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Because a starts as true, Glass Purchasing is shown whenever the question exists. The
        ' next groups then decide only whether its PTOGlass answer is hidden.
        Dim a As Boolean = True
        If a AndAlso winProps.Q297_Glass_GlassPurchasing IsNot Nothing Then
            winProps.Q297_Glass_GlassPurchasing.Visible = True
            If CType(Me.ParadigmPlusAppConfig.CanViewQAScriptHistory, Boolean) Then SharedLibrary.AddQAScriptHistory(84884, "Glass", "Glass Purchasing", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If
        ' These groups compare iPType rather than iBasePType. For EclipseSC in the Eclispe, Pro,
        ' Extra, Deluxe or Legacy series, the frame must be wider than 103.
        a = (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.EclispeSeries) AndAlso (winProps.DV95_FrameWidthValue > 103F)
        If Not a Then
            a = (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.Pro) AndAlso (winProps.DV95_FrameWidthValue > 103F)
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.Extra) AndAlso (winProps.DV95_FrameWidthValue > 103F)
        End If
        If Not a Then
            ' Any other series uses a lower limit of 98.25. For example, a width of 100 hides
            ' PTOGlass for such a series, but not for Pro, which needs more than 103.
            a = Not (winProps.iSeriesID = ProductSeries.EclispeSeries)
            a = a AndAlso (winProps.iSeriesID <> ProductSeries.Legacy)
            a = a AndAlso (winProps.iSeriesID <> ProductSeries.Extra)
            a = a AndAlso (winProps.iSeriesID <> ProductSeries.Pro)
            a = a AndAlso (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID <> ProductSeries.Deluxe) AndAlso (winProps.DV95_FrameWidthValue > 98.25F)
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.Deluxe) AndAlso (winProps.DV95_FrameWidthValue > 103F)
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.EclipseSC) AndAlso (winProps.iSeriesID = ProductSeries.Legacy) AndAlso (winProps.DV95_FrameWidthValue > 103F)
        End If
        If a AndAlso winProps.Q297_Glass_GlassPurchasing IsNot Nothing Then
            ' Only the PTOGlass answer is hidden. The question itself stays visible.
            winProps.Q297_Glass_GlassPurchasing.Answers.SetVisible(False, "PTOGlass")
            If CType(Me.ParadigmPlusAppConfig.CanViewQAScriptHistory, Boolean) Then SharedLibrary.AddQAScriptHistory(86349, "Glass", "Glass Purchasing", "PTOGlass", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
        ' a is reassigned here, so the result of the PTOGlass groups has no effect on the scrap
        ' question. Scrap Amount is shown only when the stored purchasing answer is "PTOGlass" or
        ' "NoPTO".
        a = (winProps.QV298_Glass_GlassPurchasingAnswer = "PTOGlass")
        If Not a Then
            a = (winProps.QV298_Glass_GlassPurchasingAnswer = "NoPTO")
        End If
        If a AndAlso winProps.Q299_Glass_GlassScrapAmount IsNot Nothing Then
            winProps.Q299_Glass_GlassScrapAmount.Visible = True
            If CType(Me.ParadigmPlusAppConfig.CanViewQAScriptHistory, Boolean) Then SharedLibrary.AddQAScriptHistory(84887, "Glass", "Glass Scrap Amount", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If
    End Sub
#End Region

#End Region

End Class
