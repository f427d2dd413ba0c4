' Shows or hides questions and individual answer choices on a window's question set, based on
' series ID, earlier answers, frame sizes and product type held in winProps. Each method evaluates
' its rules in order and acts only on question objects that are not Nothing, so a rule silently
' does nothing when its question is absent. After each change it adds a history record through
' SharedLibrary.AddQAScriptHistory, but only when ParadigmPlusAppConfig.CanViewQAScriptHistory is
' true. The methods do not call one another and share only the question objects reached through
' winProps. Each method first asserts that SourceWindow is the very object stored in
' winProps.oWindow.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Controls the Interior Panel Glass Purchasing question and the Interior Panel Glass Scrap
    ''' Amount question for series 18 and 1, then always removes two purchasing answer choices.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R85462(ByVal SourceWindow As AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' Reference comparison with Is, so a different window object carrying equal data still
        ' fails the assertion.
        Assert(SourceWindow Is winProps.oWindow, "PKError1")

        ' Series 18 or 1 with the internal-only answer "Yes" makes the purchasing question
        ' visible; other series leave its visibility as it was.
        If ((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            If (winProps.Q289_Glass_InteriorPanelGlassPurchasing IsNot Nothing) Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Visible = True


                ' The history call runs only when the configuration allows viewing script history,
                ' and the visible-question change above is applied either way.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParam7f41f9a07e844a8ab107b06823b54827 As String = ""
                SharedLibrary.AddQAScriptHistory(85461, "Glass", "Interior Panel Glass Purchasing", ModifiedValueParam7f41f9a07e844a8ab107b06823b54827, SharedLibrary.QAHistoryActions.ShowAnswer, "", winProps.oWindow)
            End If
        End If
        End If
        ' Exact complement of the first rule for the same two series, so for series 18 or 1
        ' exactly one of the two rules fires, while any other series triggers neither.
        If ((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            If (winProps.Q289_Glass_InteriorPanelGlassPurchasing IsNot Nothing) Then
                ' Hides only the "NoPTO" choice; the question itself stays as it was, so the other
                ' choices can still be picked.
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "NoPTO")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParam5bdade40038d4c8c8b5c9d3bfab78235 As String = ""
                ' For a hidden answer the choice text goes in the fourth argument and the empty
                ' local in the sixth, the reverse of the show-question call earlier.
                SharedLibrary.AddQAScriptHistory(85464, "Glass", "Interior Panel Glass Purchasing", "NoPTO", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParam5bdade40038d4c8c8b5c9d3bfab78235, winProps.oWindow)
            End If
        End If
        End If
        ' Scrap amount appears only for series 18 or 1 with internal-only "Yes" and a stored
        ' purchasing answer of "NoPTO" or "PTOGlassOnlyProject". Example: series 1, "Yes", "NoPTO"
        ' shows it; series 18 with "No" does not. The test reads the stored answer value, not the
        ' question object the earlier rules changed.
        If (((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "NoPTO") OrElse ((winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "NoPTO") OrElse ((winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "PTOGlassOnlyProject") OrElse ((winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso winProps.QV290_Glass_InteriorPanelGlassPurchasingAnswer = "PTOGlassOnlyProject")) Then
            If (winProps.Q291_Glass_InteriorPanelGlassScrapAmount IsNot Nothing) Then
                winProps.Q291_Glass_InteriorPanelGlassScrapAmount.Visible = True


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamae81fe3635054170bb72da61c323fcc9 As String = ""
                SharedLibrary.AddQAScriptHistory(85463, "Glass", "Interior Panel Glass Scrap Amount", "", SharedLibrary.QAHistoryActions.ShowAnswer, "", winProps.oWindow)
            End If
        End If
        End If
        ' The condition is always true, so "PTOGlass" is hidden on every run whenever the
        ' purchasing question exists.
        If (True) Then
            If (winProps.Q289_Glass_InteriorPanelGlassPurchasing IsNot Nothing) Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PTOGlass")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamcbe52347d51c4efeac67f3eb09b3058c As String = ""
                SharedLibrary.AddQAScriptHistory(85465, "Glass", "Interior Panel Glass Purchasing", "PTOGlass", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParamcbe52347d51c4efeac67f3eb09b3058c, winProps.oWindow)
            End If
        End If
        End If
        ' Also unconditional, so "PtoThermo" is removed on every run, like "PTOGlass".
        If (True) Then
            If (winProps.Q289_Glass_InteriorPanelGlassPurchasing IsNot Nothing) Then
                winProps.Q289_Glass_InteriorPanelGlassPurchasing.Answers.SetVisible(False, "PtoThermo")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamb3a48193d5e24e5ca36324da5b5baa45 As String = ""
                SharedLibrary.AddQAScriptHistory(85466, "Glass", "Interior Panel Glass Purchasing", "PtoThermo", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParamb3a48193d5e24e5ca36324da5b5baa45, winProps.oWindow)
            End If
        End If
        End If
    End Sub

    ''' <summary>
    ''' Removes 3 MM and 6 MM thickness choices from the interior and exterior panel glass
    ''' questions, based on glazing method, frame height and, for patio sliders, frame width.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R73170(ByVal SourceWindow As AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        Assert(SourceWindow Is winProps.oWindow, "PKError1")

        ' Interior 3 MM is hidden for the three single-interior glazing methods or any frame
        ' height of 85 or more. Example: height 85 with "Thermo Exterior Single Interior" hides
        ' it; height 84.9 with a sealed-unit method keeps it.
        If (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single" OrElse winProps.DV16_FrameHeightValue >= 85) Then
            If (winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing) Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParam1fddc09a04c54bf48f2e3f262ee64f09 As String = ""
                SharedLibrary.AddQAScriptHistory(73169, "Glass", "Interior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParam1fddc09a04c54bf48f2e3f262ee64f09, winProps.oWindow)
            End If
        End If
        End If
        ' Same glazing list as the 3 MM rule but without the height test, so at height 85 or more
        ' with another glazing method 6 MM stays while 3 MM is gone.
        If (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single") Then
            If (winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing) Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParame7891c897970409cba2fae6395ea8646 As String = ""
                SharedLibrary.AddQAScriptHistory(74919, "Glass", "Interior Panel Glass Thickness", "6 MM", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParame7891c897970409cba2fae6395ea8646, winProps.oWindow)
            End If
        End If
        End If
        ' Exterior 3 MM is hidden for single exterior glazing, for height 85 or more, or for a
        ' patio slider at width 93 or more. Example: slider, width 93, height 80, sealed-unit
        ' glazing still hides it.
        If (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse winProps.DV16_FrameHeightValue >= 85 OrElse (winProps.iPType = ProductTypes.DoorPatioSlider AndAlso winProps.DV95_FrameWidthValue >= 93)) Then
            If (winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing) Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "3 MM")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamb3e54379b2fa4ad2b7d113f40f559206 As String = ""
                SharedLibrary.AddQAScriptHistory(73171, "Glass", "Exterior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParamb3e54379b2fa4ad2b7d113f40f559206, winProps.oWindow)
            End If
        End If
        End If
        ' Exterior 6 MM follows only the two glazing choices, mirroring how the interior 6 MM rule
        ' drops the size tests.
        If (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") Then
            If (winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing) Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Answers.SetVisible(False, "6 MM")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamf9244e4031cf4f70925762829ee38a63 As String = ""
                SharedLibrary.AddQAScriptHistory(74918, "Glass", "Exterior Panel Glass Thickness", "6 MM", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParamf9244e4031cf4f70925762829ee38a63, winProps.oWindow)
            End If
        End If
        End If

    End Sub

    ''' <summary>
    ''' Decides whether the "V-Groove, Low-E/Argon" glass type choice stays available, hiding it
    ''' when any one of many model, size, series or operating-panel conditions holds.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R88494(ByVal SourceWindow As AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        Assert(SourceWindow Is winProps.oWindow, "PKError1")

        ' Any true clause hides the choice, so it survives only with internal-only "Yes" and every
        ' clause false. Series 4 and 5 keep it only at widths 59.375, 70.375, 104.1875, 105.625,
        ' 116.1875 or 138.1875, never at height 71.375 or above 81.1875; series 2 and 6 lose it
        ' above 81.1875. Comparisons are exact, so 104.19 counts as off-list. A negative call
        ' width or height also hides it. Example: multi-door, series 5, width 105.625, "Center
        ' Panel Operating Left" fails both panel clauses and keeps it.
        If (winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.DV43_CallWidthValue < 0 OrElse winProps.DV45_CallHeightValue < 0 OrElse winProps.QV258_Garden_DoorModelAnswer = "Cambered Top" OrElse winProps.QV258_Garden_DoorModelAnswer = "Round Top" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" OrElse (winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue <> 104.1875 AndAlso winProps.DV95_FrameWidthValue <> 105.625 AndAlso winProps.DV95_FrameWidthValue <> 138.1875 AndAlso winProps.DV95_FrameWidthValue <> 70.375 AndAlso winProps.DV95_FrameWidthValue <> 116.1875 AndAlso winProps.DV95_FrameWidthValue <> 59.375) OrElse (winProps.iSeriesID = 5 AndAlso winProps.DV16_FrameHeightValue = 71.375) OrElse winProps.QV258_Garden_DoorModelAnswer = "Select" OrElse winProps.QV258_Garden_DoorModelAnswer = "Pro" OrElse winProps.QV258_Garden_DoorModelAnswer = "Extra" OrElse winProps.QV258_Garden_DoorModelAnswer = "Deluxe" OrElse (winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue <> 116.1875 AndAlso winProps.DV95_FrameWidthValue <> 138.1875 AndAlso winProps.DV95_FrameWidthValue <> 59.375 AndAlso winProps.DV95_FrameWidthValue <> 70.375 AndAlso winProps.DV95_FrameWidthValue <> 105.625 AndAlso winProps.DV95_FrameWidthValue <> 104.1875) OrElse (winProps.iSeriesID = 4 AndAlso winProps.DV16_FrameHeightValue = 71.375) OrElse (winProps.iSeriesID = 4 AndAlso winProps.DV16_FrameHeightValue > 81.1875) OrElse (winProps.iSeriesID = 2 AndAlso winProps.DV16_FrameHeightValue > 81.1875) OrElse (winProps.iSeriesID = 6 AndAlso winProps.DV16_FrameHeightValue > 81.1875) OrElse ((winProps.iPType = ProductTypes.DoorMulti AndAlso winProps.iSeriesID = 5) AndAlso winProps.DV95_FrameWidthValue <> 104.1875 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse ((winProps.iPType = ProductTypes.DoorMulti AndAlso winProps.iSeriesID = 4) AndAlso winProps.DV95_FrameWidthValue <> 104.1875 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse ((winProps.iPType = ProductTypes.DoorMulti AndAlso winProps.iSeriesID = 5) AndAlso winProps.DV95_FrameWidthValue <> 105.625 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse ((winProps.iPType = ProductTypes.DoorMulti AndAlso winProps.iSeriesID = 4) AndAlso winProps.DV95_FrameWidthValue <> 105.625 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse (winProps.iSeriesID = 5 AndAlso winProps.DV16_FrameHeightValue > 81.1875) OrElse (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            ' When the glass type question is absent, neither the hide nor the history entry
            ' happens.
            If (winProps.Q18_Glass_GlassType IsNot Nothing) Then
                ' Only this single answer choice is hidden; every other glass type choice keeps
                ' whatever visibility it already had.
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon")


                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim ModifiedValueParamaaa36d3ea8ea46c9b30948dd9bf6b607 As String = ""
                ' The history call passes the hidden choice text in the fourth argument and the
                ' empty local in the sixth, the same layout the other hide-answer records use.
                SharedLibrary.AddQAScriptHistory(12821, "Glass", "Glass Type", "V-Groove, Low-E/Argon", SharedLibrary.QAHistoryActions.HideAnswer, ModifiedValueParamaaa36d3ea8ea46c9b30948dd9bf6b607, winProps.oWindow)
            End If
        End If
        End If

    End Sub

End Class
