' Hides answers and shows questions in a window's glass option questions, based on product type,
' series, frame width, an internal-only options answer and the exterior panel glass type answer.
' Each rule block first checks that the question object exists, then changes visibility, and
' records the change with SharedLibrary.AddQAScriptHistory when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set. WindowQuestionFiltering_R83446 applies its
' own rules and then calls R84853, R83461, R83465 or R83463 depending on call sizes and the chosen
' glass type. All methods take the same four arguments, but only winProps is read or changed here;
' the other three are just passed along to the nested rule methods.
Imports WeltaRia
Imports PKLibrary
Imports System.Data.SqlClient
Imports CommonLibrary.Extensions

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering


    ''' <summary>
    ''' Applies a rule that has no condition: it always hides five Glass Type answers and two
    ''' Glazing Method answers on the current window.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R59298(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim tmpBoolean As Boolean


        tmpBoolean = True
        ' The flag is set to True just above, so this section always runs; it has the same
        ' flag-then-test shape as the conditional rules.
        If tmpBoolean = True Then  'Start Then section

            ' If the window has no Glass Type question, the hide and its history entry are both
            ' skipped, so a missing question never raises an error here.
            If Not winProps.Q18_Glass_GlassType Is Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Custom")

                ' The history call records the rule number, question group, question, answer and
                ' action; it only runs when the configuration flag allows viewing QA script
                ' history.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(13788, "Glass", "Glass Type", "Custom", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q18_Glass_GlassType Is Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze, Low-E/Argon")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(13797, "Glass", "Glass Type", "Bronze, Low-E/Argon", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q18_Glass_GlassType Is Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey, Low-E/Argon")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(59295, "Glass", "Glass Type", "Grey, Low-E/Argon", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q18_Glass_GlassType Is Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Low-E/Argon")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(13800, "Glass", "Glass Type", "Low-E/Argon", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q18_Glass_GlassType Is Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Prime LowE")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(90385, "Glass", "Glass Type", "Prime LowE", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            ' Glazing Method answers are hidden the same way, with their own null check on that
            ' question.
            If Not winProps.Q277_Glass_GlazingMethod Is Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Laminated - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(13794, "Glass", "Glazing Method", "Laminated - Sealed Unit", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q277_Glass_GlazingMethod Is Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(59297, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section
    End Sub 'WindowQuestionFiltering_R59298

    ''' <summary>
    ''' Entry rule for exterior panel glass: it hides an answer for oversized frames, restricts
    ''' thicknesses, and then passes control to other rule methods based on the current answers.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R83446(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim tmpBoolean As Boolean

        ' The frame-width limit depends on both product type and series, and series 1 allows
        ' slightly wider frames than series 18. For example, iPType 25 with width 157 is true for
        ' series 18 (over 155.4375) but false for series 1 (not over 159.6250). Any other type or
        ' series gives False.
        tmpBoolean = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 105.2500) OrElse (winProps.iPType = 25 AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 155.4375) OrElse (winProps.iPType = 26 AndAlso winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue > 209.0000) OrElse (winProps.iPType = 24 AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 108.3750) OrElse (winProps.iPType = 25 AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 159.6250) OrElse (winProps.iPType = 26 AndAlso winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue > 214.4375)
        If tmpBoolean Then

            If Not winProps.Q283_Glass_ExteriorPanelGlassType Is Nothing Then
                winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(False, "LowE-PLUS")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(87973, "Glass", "Exterior Panel Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the If Then section

        ' Only a negative call width or height runs the purchasing rules in R84853; zero or
        ' positive sizes skip them.
        tmpBoolean = winProps.DV43_CallWidthValue < 0 OrElse winProps.DV45_CallHeightValue < 0
        If tmpBoolean Then
            Call WindowQuestionFiltering_R84853(SourceWindow, wrapProps, winProps, wsProps)

        End If

        ' The test is inverted. The section runs only when the series is 18 and the internal-only
        ' answer is not "Yes". For example, series 1 makes tmpBoolean True, so both thicknesses
        ' stay visible.
        tmpBoolean = winProps.iSeriesID <> 18 OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If tmpBoolean = False Then  'Start Then section

            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "5 MM")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(83442, "Glass", "Exterior Panel Glass Thickness", "5 MM", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(83443, "Glass", "Exterior Panel Glass Thickness", "6 MM", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' Answers are matched by plain string equality against fixed texts, so an answer spelled
        ' or spaced differently matches none of the three dispatch rules below.
        tmpBoolean = winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Low-E/Argon" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Clear" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS"
        If tmpBoolean Then
            Call WindowQuestionFiltering_R83461(SourceWindow, wrapProps, winProps, wsProps)

        End If

        ' The three answer sets tested here and around are disjoint, so at most one of R83461,
        ' R83465 and R83463 runs per call.
        tmpBoolean = winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Custom"
        If tmpBoolean Then
            Call WindowQuestionFiltering_R83465(SourceWindow, wrapProps, winProps, wsProps)

        End If

        ' Grey and Bronze answers, with or without Low-E/Argon, go to R83463.
        tmpBoolean = winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Grey" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Bronze" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Grey, Low-E/Argon" OrElse winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer = "Bronze, Low-E/Argon"
        If tmpBoolean Then
            Call WindowQuestionFiltering_R83463(SourceWindow, wrapProps, winProps, wsProps)

        End If
    End Sub 'WindowQuestionFiltering_R83446

    ''' <summary>
    ''' Controls the Exterior Panel Glass Purchasing and Scrap Amount questions. It is reached from
    ''' R83446 when a call size is negative, and it only shows whole questions or hides single
    ''' answers.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R84853(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim tmpBoolean As Boolean

        ' The purchasing question is shown only for series 18 or 1 when internal-only options are
        ' "Yes"; for any other series it is left as it is.
        tmpBoolean = (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                ' This sets the whole question visible, unlike the blocks that hide one answer at
                ' a time.
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(84849, "Glass", "Exterior Panel Glass Purchasing", "", SharedLibrary.QAHistoryActions.SetVisible_True, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' AndAlso binds tighter than OrElse, so this reads as: series 18 or 1, internal-only
        ' "Yes", and purchasing answer "PTOGlass" or "NoPTO". For example, series 1, "Yes" and
        ' "NoPTO" gives True and shows the scrap amount question.
        tmpBoolean = winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "PTOGlass" OrElse winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "PTOGlass" OrElse winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "NoPTO" OrElse winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV285_Glass_ExteriorPanelGlassPurchasingAnswer = "NoPTO"
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q286_Glass_ExteriorPanelGlassScrapAmount Is Nothing Then
                winProps.Q286_Glass_ExteriorPanelGlassScrapAmount.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(84850, "Glass", "Exterior Panel Glass Scrap Amount", "", SharedLibrary.QAHistoryActions.SetVisible_True, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' For series 18 or 1, this is the opposite case to the show rule above. When internal-only
        ' options are not "Yes", "PTOGlass" is hidden. Other series match neither rule.
        tmpBoolean = (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(84851, "Glass", "Exterior Panel Glass Purchasing", "PTOGlass", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' Independent of series: product type 24 with frame width over 98.25 (for example 100)
        ' hides "PTOGlass". This can hide it a second time after the rule above and add a second
        ' history entry.
        tmpBoolean = winProps.iPType = 24 AndAlso winProps.DV95_FrameWidthValue > 98.2500
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(86347, "Glass", "Exterior Panel Glass Purchasing", "PTOGlass", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' Always true, so "PTOGlassOnly" and "PTOGlassOnlyProject" are hidden every time this
        ' method runs.
        tmpBoolean = True
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlassOnly")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(85460, "Glass", "Exterior Panel Glass Purchasing", "PTOGlassOnly", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlassOnlyProject")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(85473, "Glass", "Exterior Panel Glass Purchasing", "PTOGlassOnlyProject", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section

        ' Same condition as the earlier series check, so whenever "PTOGlass" was hidden for a
        ' non-"Yes" internal-only answer, "NoPTO" is hidden too.
        tmpBoolean = (winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        If tmpBoolean = True Then  'Start Then section

            If Not winProps.Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                winProps.Q284_Glass_ExteriorPanelGlassPurchasing.Answers.SetVisible(False, "NoPTO")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(84852, "Glass", "Exterior Panel Glass Purchasing", "NoPTO", SharedLibrary.QAHistoryActions.SetVisible_False, "", winProps.oWindow)
                End If ' if viewqascripthistory

            End If 'wnds already filtered or not


        End If 'Ends the Start Then section
    End Sub 'WindowQuestionFiltering_R84853

End Class 'GeneratedScript_WindowQuestionFiltering
