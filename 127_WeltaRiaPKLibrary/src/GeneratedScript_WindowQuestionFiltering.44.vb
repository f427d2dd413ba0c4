' Narrows the answer choices on a window's glass questions according to its product type, series,
' frame size and earlier answers. Each routine takes the same four arguments but reads only
' winProps, whose question objects it edits in place; the other arguments are only passed on to
' the routines it calls. Single answers are hidden with Answers.SetVisible(False, value), and
' whole questions are shown by setting Visible. Each change first checks that the question is not
' Nothing, so a missing question is skipped. When ParadigmPlusAppConfig.CanViewQAScriptHistory is
' set, every change is also logged through SharedLibrary.AddQAScriptHistory. R83449 runs its own
' rules and then hands off to further routines, chosen by the call dimensions and the interior
' glass type answer.
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "WindowQuestionFiltering_83464"
    ''' <summary>
    ''' Hides exterior glass thickness choices on series 18 doors using two independent size tests,
    ''' so a unit may lose 4 MM, 3 MM, both or neither. Both can only happen for folding doors,
    ''' because for swing and sliding doors the width limits of the two tests do not overlap.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R83461(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        ' 4 MM is hidden for small series 18 doors unless the internal-only answer is exactly
        ' "Yes". Swing doors pass with width <= 83 and height <= 81, or with width <= 70 and
        ' height <= 95.1875. For example, width 65 and height 90 passes the second pair, while
        ' width 75 and height 90 fails both and keeps 4 MM. Sliding doors use 122.0625/81 or
        ' 102.5625/95.1875, and folding doors are tested on height only.
        If ( _
            (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 83.0000000000000R AndAlso winProps.DV16_FrameHeightValue <= 81.0000000000000R) _
            OrElse (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 70.0000000000000R AndAlso winProps.DV16_FrameHeightValue <= 95.1875000000000R) _
            OrElse (winProps.iPType = ProductTypes.SLIDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 122.062500000000R AndAlso winProps.DV16_FrameHeightValue <= 81.0000000000000R) _
            OrElse (winProps.iPType = ProductTypes.SLIDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 102.562500000000R AndAlso winProps.DV16_FrameHeightValue <= 95.1875000000000R) _
            OrElse (winProps.iPType = ProductTypes.FOLDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV16_FrameHeightValue <= 95.1875000000000R) _
            ) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            ' The Nothing check skips the rule when this window has no exterior thickness
            ' question, and logging only follows a hide that was actually made.
            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "4 MM")
                ' History is written only when the app config allows viewing QA script history.
                ' The numeric first argument tags this rule's entry in that log.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83457, "Glass", _
                        "Exterior Panel Glass Thickness", "4 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If

        ' 3 MM is hidden for wider series 18 doors: swing doors above 83 and sliding doors above
        ' 122.0625, exactly where the first width limits of the 4 MM rule stop. So a swing door 83
        ' wide and 81 high loses 4 MM but keeps 3 MM. Folding doors above 138.5 lose 3 MM whatever
        ' the internal-only answer, so a folding door 150 wide and 90 high that is not
        ' internal-only loses both sizes.
        If (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 83.0000000000000R AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.SLIDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 122.062500000000R AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.FOLDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 138.500000000000R) _
            Then

            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83458, "Glass", _
                        "Exterior Panel Glass Thickness", "3 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If
    End Sub


#End Region

#Region "WindowQuestionFiltering_83468"
    ''' <summary>
    ''' Hides both 3 MM and 4 MM exterior thickness on any series 18 window whose internal-only
    ''' answer is not "Yes", with no test of product type or size.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R83465(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        If (winProps.iSeriesID = 18) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83464, "Glass", _
                        "Exterior Panel Glass Thickness", "3 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If

            ' This pair is logged under its own identifier, separate from the 3 MM entry, so each
            ' hidden answer leaves its own history row.
            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "4 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83466, "Glass", _
                        "Exterior Panel Glass Thickness", "4 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If
    End Sub


#End Region

#Region "WindowQuestionFiltering_83466"
    ''' <summary>
    ''' Uses the same gate as R83465 but hides only 3 MM, leaving 4 MM available.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R83463(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        If (winProps.iSeriesID = 18) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83462, "Glass", _
                        "Exterior Panel Glass Thickness", "3 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If
    End Sub


#End Region

#Region "WindowQuestionFiltering_83450"
    ''' <summary>
    ''' Runs the interior glass rules for a window and then dispatches to narrower routines. The
    ''' steps run in order: the LowE-PLUS width rule, the call-dimension check, the series 18
    ''' thickness rule, then one dispatch per group of interior glass type answers. Later steps act
    ''' on the question objects as the earlier steps left them.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R83449(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        ' LowE-PLUS is hidden from the interior glass type when the frame is wider than a limit
        ' set per product type and series, with no internal-only check. Swing doors share 105.25.
        ' Sliding doors use 155.4375 for series 18 and 159.625 for series 1, so a sliding frame
        ' 157 wide loses LowE-PLUS only in series 18. Folding doors use 209 and 214.4375, and
        ' other series never match.
        If (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 105.250000000000R) _
            OrElse (winProps.iPType = ProductTypes.SLIDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 155.437500000000R) _
            OrElse (winProps.iPType = ProductTypes.FOLDINGDOOR AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 209.000000000000R) _
            OrElse (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 105.250000000000R) _
            OrElse (winProps.iPType = ProductTypes.SLIDINGDOOR AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 159.625000000000R) _
            OrElse (winProps.iPType = ProductTypes.FOLDINGDOOR AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 214.437500000000R) _
            Then

            If Not winProps.Q288_Glass_InteriorPanelGlassType Is Nothing Then
                winProps.Q288_Glass_InteriorPanelGlassType.Answers.SetVisible(False, "LowE-PLUS")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        87974, "Glass", _
                        "Interior Panel Glass Type", "LowE-PLUS", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If

        ' A negative call width or call height sends the window through R84855, which handles the
        ' interior glass purchasing and scrap amount questions; a value of zero does not trigger
        ' it.
        If winProps.DV43_CallWidthValue < 0 OrElse winProps.DV45_CallHeightValue < 0 Then

            WindowQuestionFiltering_R84855(SourceWindow, wrapProps, winProps, wsProps)

        End If

        ' Series 18 windows that are not internal-only lose both 5 MM and 6 MM interior thickness.
        If (winProps.iSeriesID = 18) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If Not winProps.Q282_Glass_InteriorPanelGlassThickness Is Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "5 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83450, "Glass", _
                        "Interior Panel Glass Thickness", "5 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If

            ' Logged under a separate identifier from the 5 MM entry so each hidden answer has its
            ' own history row.
            If Not winProps.Q282_Glass_InteriorPanelGlassThickness Is Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83452, "Glass", _
                        "Interior Panel Glass Thickness", "6 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If

        ' The interior glass type answer picks the follow-up routine by exact string match. The
        ' three answer groups share no value, so for an unchanged answer at most one call runs,
        ' and an answer outside all groups, such as an empty one, triggers none. Grey and Bronze
        ' answers, with or without Low-E/Argon, go to R83472.
        If winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Grey" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Bronze" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Grey, Low-E/Argon" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Bronze, Low-E/Argon" _
                    Then
            WindowQuestionFiltering_R83472(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' A Custom answer goes to its own routine.
        If winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Custom" Then
            WindowQuestionFiltering_R83470(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Clear and Low-E style answers, including LowE-PLUS and V-Groove with Low-E/Argon, go to
        ' R83467.
        If winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Low-E/Argon" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "Clear" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" _
                    OrElse winProps.QV292_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" _
                    Then
            WindowQuestionFiltering_R83467(SourceWindow, wrapProps, winProps, wsProps)
        End If

    End Sub


#End Region

#Region "WindowQuestionFiltering_84855"
    ''' <summary>
    ''' Controls the interior glass purchasing question and its scrap amount follow-up.
    ''' Internal-only series 18 or 1 windows get the purchasing question shown, and the scrap amount
    ''' too once purchasing is PTOGlass or NoPTO. Other series 18 or 1 windows lose those two
    ''' purchasing answers instead. A size rule and an unconditional rule then remove further
    ''' purchasing answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84855(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        ' Shows the whole purchasing question, logged as SetVisible rather than SetVisibility,
        ' only for internal-only windows of series 18 or 1.
        If (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse _
            (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        84854, "Glass", _
                        "Interior Panel Glass Purchasing", "", _
                        SharedLibrary.QAHistoryActions.SetVisible, "", _
                        winProps.oWindow)
            End If
        End If

        ' Scrap amount appears only when the purchasing answer is PTOGlass or NoPTO on an
        ' internal-only series 18 or 1 window. For example, series 1, internal-only, with answer
        ' NoPTO shows it, while any other purchasing answer leaves it untouched.
        If (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "PTOGlass") OrElse _
            (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "PTOGlass") OrElse _
            (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "NoPTO") OrElse _
            (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "NoPTO") _
            Then

            If Not winProps.Q291_Glass_InteriorPanelGlassScrapAmount Is Nothing Then
                winProps.Q291_Glass_InteriorPanelGlassScrapAmount.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        84856, "Glass", _
                        "Interior Panel Glass Scrap Amount", "", _
                        SharedLibrary.QAHistoryActions.SetVisible, "", _
                        winProps.oWindow)
            End If
        End If

        ' AndAlso binds tighter than OrElse, so this reads (series 18 and not internal-only) or
        ' (series 1 and not internal-only). Within those two series it is the exact complement of
        ' the show rule above.
        If (winProps.iSeriesID = 18) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse _
            (winProps.iSeriesID = 1) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "NoPTO")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        84857, "Glass", _
                        "Interior Panel Glass Purchasing", "NoPTO", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        84858, "Glass", _
                        "Interior Panel Glass Purchasing", "PTOGlass", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If

        ' Swing doors wider than 98.25 lose PTOGlass whatever their series or internal-only
        ' answer. An internal-only swing door 100 wide can therefore have the question shown but
        ' without PTOGlass.
        If (winProps.iPType = ProductTypes.SWINGDOOR AndAlso winProps.DV95_FrameWidthValue > 98.2500000000000R) Then

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        86348, "Glass", _
                        "Interior Panel Glass Purchasing", "PTOGlass", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If

        ' The condition is the constant True, so PTOGlassOnly and PTOGlassOnlyProject are hidden
        ' every time this routine runs.
        If (True) Then

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlassOnly")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        85459, "Glass", _
                        "Interior Panel Glass Purchasing", "PTOGlassOnly", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If

            If Not winProps.Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlassOnlyProject")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        85474, "Glass", _
                        "Interior Panel Glass Purchasing", "PTOGlassOnlyProject", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If
    End Sub


#End Region

#Region "WindowQuestionFiltering_83471"
    ''' <summary>
    ''' Hides 3 MM interior thickness for series 18 windows that are not internal-only. R83449 calls
    ''' it for Grey and Bronze interior glass answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R83472(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        If (winProps.iSeriesID = 18) AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If Not winProps.Q282_Glass_InteriorPanelGlassThickness Is Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then _
                    SharedLibrary.AddQAScriptHistory( _
                        83471, "Glass", _
                        "Interior Panel Glass Thickness", "3 MM", _
                        SharedLibrary.QAHistoryActions.SetVisibility, "", _
                        winProps.oWindow)
            End If
        End If
    End Sub


#End Region

End Class
