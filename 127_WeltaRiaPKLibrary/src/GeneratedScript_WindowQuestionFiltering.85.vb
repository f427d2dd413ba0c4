' Narrows the grille applications and grille patterns offered for a window from its question
' answers, shape and grille-application data. The override runs the base filtering first, wraps
' the window and its grille application in info objects, then tests a run of independent
' conditions in a fixed order. Each match calls SetVisible with a numeric code and, when QA script
' history is enabled, logs the same code as a Hide or Show entry. Because later blocks can reverse
' earlier ones for the same code, the order of the blocks decides the final visibility.
Imports ZALDETIA.Protocol2008
Imports WeltaRia.Data

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    <JitInPKCaching()>
    Public Overrides Sub GrilleAppAndPatternFiltering(ByVal SourceWindow As AWindow)
        ' Base filtering runs before the null check, so it still runs when SourceWindow is
        ' Nothing.
        MyBase.GrilleAppAndPatternFiltering(SourceWindow)
        If SourceWindow Is Nothing Then
            Return
        End If
        Dim grilleApp As AGrilleApp
        Dim grilleAppInfo As GrilleAppInfo_GAPF
        Dim window As AWindow = SourceWindow
        grilleApp = Nothing
        ' Grilleapp is read without a null check, so grilleAppInfo may be built from Nothing.
        grilleApp = window.Grilleapp
        grilleAppInfo = New GrilleAppInfo_GAPF(grilleApp)
        Dim condition As Boolean
        Dim windowInfo As New WindowInfo_GAPF(window)

        ' Exactly one of this rule and the one below runs, since their conditions are complements.
        ' For example, an sPType of "Double Sliding" contains "Sliding" in any case, so R56214
        ' runs. An empty or Nothing sPType goes to R56216 instead.
        condition = Not String.IsNullOrEmpty(windowInfo.sPType) AndAlso windowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If condition Then
            GrilleAppAndPatternFiltering_R56214(SourceWindow, grilleAppInfo, windowInfo)
        End If

        ' This is the exact negation of the test above, so a window never gets both rule sets or
        ' neither.
        condition = String.IsNullOrEmpty(windowInfo.sPType) OrElse windowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        If condition Then
            GrilleAppAndPatternFiltering_R56216(SourceWindow, grilleAppInfo, windowInfo)
        End If

        ' Only the literal "No" triggers this. Any other answer, including an empty one, leaves
        ' grille application 8 as it is.
        condition = windowInfo.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
        If condition Then
            ' Each visibility change is guarded on oWindow, but the history entry below is not.
            ' With history enabled, a Hide or Show is logged even when no window was changed.
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrilleApps.SetVisible(False, 8)
            End If
            ' The config flag is read and converted again in every block, so a change to it during
            ' the method affects only the later blocks.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60586, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.Hide, "8", windowInfo.oWindow)
            End If
        End If

        ' When iGAI is 6 or 7, pattern 2 is hidden and patterns 0, 100 and 20 are shown. Later
        ' blocks can hide some of these again: a matching glass answer hides 0, and iGAI 7 alone
        ' hides 5.
        condition = grilleAppInfo.iGAI = 6 OrElse grilleAppInfo.iGAI = 7
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 2)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60678, "Grilles", "Grille Pattern", "2", SharedLibrary.QAHistoryActions.Hide, "2", windowInfo.oWindow)
            End If
            ' These Show calls make 0, 100 and 20 visible even if the base filtering hid them.
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(True, 0)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60675, "Grilles", "Grille Pattern", "0", SharedLibrary.QAHistoryActions.Show, "0", windowInfo.oWindow)
            End If
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(True, 100)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60680, "Grilles", "Grille Pattern", "100", SharedLibrary.QAHistoryActions.Show, "100", windowInfo.oWindow)
            End If
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(True, 20)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60679, "Grilles", "Grille Pattern", "20", SharedLibrary.QAHistoryActions.Show, "20", windowInfo.oWindow)
            End If
        End If

        ' This is the same test used later for pattern 11, so a rectangular transom loses both
        ' patterns 10 and 11.
        condition = windowInfo.iShape = WindowTypes.Rectangle AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom"
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 10)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(62744, "Grilles", "Grille Pattern", "10", SharedLibrary.QAHistoryActions.Hide, "10", windowInfo.oWindow)
            End If
        End If

        ' Pattern 1 is hidden for the four curved or angled shapes with a "Transom" answer, but
        ' only when the QV16 answer is not "Yes". For example, a HalfRound transom with QV16 "Yes"
        ' keeps pattern 1 but still loses 5 and 2 below.
        condition = (windowInfo.iShape = WindowTypes.HalfRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom" AndAlso windowInfo.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (windowInfo.iShape = WindowTypes.Eyebrow AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom" AndAlso windowInfo.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (windowInfo.iShape = WindowTypes.QuarterRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom" AndAlso windowInfo.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (windowInfo.iShape = WindowTypes.Trapezoid AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom" AndAlso windowInfo.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 1)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(62814, "Grilles", "Grille Pattern", "1", SharedLibrary.QAHistoryActions.Hide, "1", windowInfo.oWindow)
            End If
        End If

        ' This is the same shape-and-transom test without the QV16 exclusion, plus iGAI 7 on its
        ' own. Pattern 5 is therefore hidden for any window whose iGAI is 7, whatever its shape.
        condition = (windowInfo.iShape = WindowTypes.HalfRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.Eyebrow AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.QuarterRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.Trapezoid AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse grilleAppInfo.iGAI = 7
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 5)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(62815, "Grilles", "Grille Pattern", "5", SharedLibrary.QAHistoryActions.Hide, "5", windowInfo.oWindow)
            End If
        End If

        ' This repeats the shape-and-transom test without the iGAI term. Pattern 2 can also be
        ' hidden by the iGAI 6/7 block, and both hides leave it hidden.
        condition = (windowInfo.iShape = WindowTypes.HalfRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.Eyebrow AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.QuarterRound AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom") _
            OrElse (windowInfo.iShape = WindowTypes.Trapezoid AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom")
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 2)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(62816, "Grilles", "Grille Pattern", "2", SharedLibrary.QAHistoryActions.Hide, "2", windowInfo.oWindow)
            End If
        End If

        ' The answer must match this text exactly. Because this block runs after the iGAI 6/7
        ' block, it hides pattern 0 again even when that block had shown it.
        condition = windowInfo.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 0)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(66654, "Grilles", "Grille Pattern", "0", SharedLibrary.QAHistoryActions.Hide, "0", windowInfo.oWindow)
            End If
        End If

        ' This condition is identical to the one guarding pattern 10, and the two blocks could be
        ' merged without changing behaviour.
        condition = windowInfo.iShape = WindowTypes.Rectangle AndAlso windowInfo.QV15_UnitType_OperationVentingAnswer = "Transom"
        If condition Then
            If windowInfo.oWindow IsNot Nothing Then
                windowInfo.oWindow.AllGrillePatterns.SetVisible(False, 11)
            End If
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(62745, "Grilles", "Grille Pattern", "11", SharedLibrary.QAHistoryActions.Hide, "11", windowInfo.oWindow)
            End If
        End If

        ' This test runs last, so R75419 sees the visibility left by all the blocks above. Any of
        ' the three listed answers triggers it, and any other value, including an empty one, skips
        ' it.
        condition = windowInfo.QV23_UnitType_CommodityDoorAnswer = "Economy" _
            OrElse windowInfo.QV23_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" _
            OrElse windowInfo.QV23_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC"
        If condition Then
            GrilleAppAndPatternFiltering_R75419(SourceWindow, grilleAppInfo, windowInfo)
        End If
    End Sub

End Class
