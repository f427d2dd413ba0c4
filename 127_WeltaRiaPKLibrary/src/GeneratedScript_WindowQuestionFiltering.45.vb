' Rule methods that trim the answer choices offered for a window's glass questions and reveal
' related glass questions. The choices depend on series ID, product type, frame width and height,
' and the internal-only unit-type answer. Each rule reads and changes the shared winProps object.
' It checks that the target question is not Nothing before touching it, and it writes a QA history
' entry only when CanViewQAScriptHistory is set. R83447 and R83453 first pass all four arguments
' on to another rule when the call width or height is negative. After that they hide thickness
' choices, so that other rule always runs before their own hiding.
Imports WeltaRia.PKLibrary.Generated
Imports WeltaRia.PKLibrary.BusinessLogic

Partial Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Window Question Filtering Rules (83447)"

    'Start Rule# 83470 : Window Question Filtering
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R83470(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' VB compares a Nothing string as empty, so an unset internal-only answer passes the "<>
        ' Yes" test. Series 18 without "Yes" loses both 3 MM and 4 MM for the interior panel.
        If winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            ' Each answer has its own null check and block, so removing or reordering one block
            ' leaves the others unaffected.
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                ' The history entry below records this call as Hidden for the given answer text.
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The logged ID differs from the rule number, and each hidden answer gets its
                    ' own ID. The empty string and the window are passed through unchanged.
                    SharedLibrary.AddQAScriptHistory(83468, "Glass", "Interior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                ' Runs even if hiding 3 MM above did nothing, as long as the question exists.
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "4 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83469, "Glass", "Interior Panel Glass Thickness", "4 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
    'End Rule #83470

    'Start Rule# 83467 : Window Question Filtering
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R83467(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The clauses are alternative size envelopes, and any one of them is enough. For a series
        ' 18 two-panel door at 75 x 90, the first clause fails (90 > 81) and the second fails (75
        ' > 70), so 4 MM stays. At 65 x 90 the second clause matches and 4 MM is hidden.
        ' Four-panel doors are limited by height only.
        If ((winProps.iPType = ProductTypes.PatioDoor2Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 83.0F AndAlso winProps.DV16_FrameHeightValue <= 81.0F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor2Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 70.0F AndAlso winProps.DV16_FrameHeightValue <= 95.1875F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor3Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 122.0625F AndAlso winProps.DV16_FrameHeightValue <= 81.0F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor3Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <= 102.5625F AndAlso winProps.DV16_FrameHeightValue <= 95.1875F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor4Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV16_FrameHeightValue <= 95.1875F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) _
            AndAlso winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
            ' Only 4 MM is hidden here; 3 MM is decided by the separate block below.
            winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "4 MM")
            ' The hide above takes effect whether or not this logging flag is on.
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(83459, "Glass", "Interior Panel Glass Thickness", "4 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        ' This block is independent of the one above, so a unit can match both, neither, or one. A
        ' two-panel door at 90 wide hides 3 MM, while one at 75 x 90 matches neither block and
        ' keeps both sizes. The four-panel clause (width > 138.5) has no internal-only check, so
        ' it applies even when the answer is "Yes".
        If ((winProps.iPType = ProductTypes.PatioDoor2Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 83.0F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor3Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 122.0625F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
            OrElse (winProps.iPType = ProductTypes.PatioDoor4Panel AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 138.5F)) _
            AndAlso winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
            ' The 3 MM choice is dropped for the wide units selected above.
            winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' This entry uses its own logged ID, separate from the one for the 4 MM entry
                ' above.
                SharedLibrary.AddQAScriptHistory(83460, "Glass", "Interior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If
    End Sub
    'End Rule #83467

    'Start Rule# 83447 : Window Question Filtering
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R83447(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' R85462 runs only when a call dimension is negative; zero or positive values skip it. Its
        ' effects on winProps are in place before the hiding below.
        If winProps.DV43_CallWidthValue < 0 OrElse winProps.DV45_CallHeightValue < 0 Then
            Me.WindowQuestionFiltering_R85462(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Under the same series 18, non-internal condition as R83470, this rule hides 5 MM, 3 MM
        ' and 6 MM on the interior question.
        If winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                ' Hiding an answer that is already hidden is repeated without any check.
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "5 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83444, "Glass", "Interior Panel Glass Thickness", "5 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            ' 3 MM is hidden here and in R83470, each with its own history ID.
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83448, "Glass", "Interior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            ' With 5 MM, 3 MM and 6 MM hidden here and 4 MM in R83470, a series 18 non-internal
            ' unit loses all four of these interior sizes.
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83445, "Glass", "Interior Panel Glass Thickness", "6 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
    'End Rule #83447

    'Start Rule# 83453 : Window Question Filtering
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R83453(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The call reaches R85469, shown below, so the purchasing question changes run before the
        ' exterior thickness hiding.
        If winProps.DV43_CallWidthValue < 0 OrElse winProps.DV45_CallHeightValue < 0 Then
            Me.WindowQuestionFiltering_R85469(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' This mirrors R83447 but targets the exterior question Q281, with its own history IDs.
        If winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "5 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83454, "Glass", "Exterior Panel Glass Thickness", "5 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            ' This null check is repeated on its own, like the others.
            If winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83456, "Glass", "Exterior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            ' This is the last of the three exterior sizes hidden in this rule.
            If winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83455, "Glass", "Exterior Panel Glass Thickness", "6 MM", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
    'End Rule #83453

#End Region

#Region "Window Question Filtering Rules (85469)"
    'Start Rule# 85469 : Window Question Filtering
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R85469(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The question is shown only for series 18 or 1 with the internal-only answer exactly
        ' "Yes". This rule never sets Visible to False, so a question shown earlier stays shown.
        If ((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) AndAlso winProps.Q284_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then
            winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Visible = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(85467, "Glass", "Exterior Panel Glass Purchasing", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
            End If
        End If

        ' The condition is the literal True, so PTOGlass and PtoThermo are hidden on every call
        ' for every series.
        If True Then
            If winProps.Q284_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then
                ' Answer texts are matched as written, including their mixed casing.
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85470, "Glass", "Exterior Panel Glass Purchasing", "PTOGlass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            If winProps.Q284_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PtoThermo")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85471, "Glass", "Exterior Panel Glass Purchasing", "PtoThermo", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' For series 18 or 1 without "Yes", NoPTO and PTOGlassOnlyProject are hidden as well.
        ' Series 18 with a blank internal answer therefore loses all four choices named in this
        ' rule.
        If (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If winProps.Q284_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then
                ' Together with the two hides above, this leaves only choices not named in this
                ' rule for such units.
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "NoPTO")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85472, "Glass", "Exterior Panel Glass Purchasing", "NoPTO", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If

            If winProps.Q284_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlassOnlyProject")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85475, "Glass", "Exterior Panel Glass Purchasing", "PTOGlassOnlyProject", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' The current purchasing answer is read from QV285, not from the visible choice list.
        ' Series 1 with "Yes" and answer NoPTO shows the scrap amount; the same unit with answer
        ' PTOGlass does not.
        If ((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "NoPTO") _
            OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "NoPTO") _
            OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "PTOGlassOnlyProject") _
            OrElse (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "PTOGlassOnlyProject")) _
            AndAlso winProps.Q286_Glass_ExteriorPanelGlassScrapAmount IsNot Nothing Then
            ' Only True is ever assigned here. When the condition fails, the question keeps
            ' whatever visibility it already had.
            winProps.Q286_Glass_ExteriorPanelGlassScrapAmount.Visible = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' This is logged as Visible with an empty answer text, because it applies to the
                ' whole question rather than to one choice.
                SharedLibrary.AddQAScriptHistory(85468, "Glass", "Exterior Panel Glass Scrap Amount", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
            End If
        End If
    End Sub
    'End Rule #85469

#End Region

End Class
