' Hides or shows individual answer options on a window's configuration questions, using other
' answers already stored on winProps: the internal-only flag, product branding, fiberglass texture
' and manufacturer, panel width, series and product type. Each rule first checks that the target
' question object exists, then toggles one answer by its text. When the app configuration allows
' QA script history, the rule also records the change with a numeric rule id and the section,
' question and answer captions. Named custom actions run at fixed points between the rules. Custom
' conditions are evaluated only when needed, and their results are cached on winProps through
' paired CF_ and CFNotSet_ fields so later checks reuse them. Steps run strictly top to bottom, so
' the position of each block decides what has already run before it.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Takes the window being filtered plus three property bags. Only SourceWindow and winProps are
    ''' read directly; all four are forwarded unchanged to WindowQuestionFiltering_R88325. Every
    ''' DirectCast(Me, VSAPKLibrary) below requires the runtime instance to be a VSAPKLibrary, or
    ''' the cast throws InvalidCastException before any history is written.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_S30(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Not binds more loosely than =, so this reads Not (answer = "Yes"). VB string equality
        ' treats Nothing as an empty string, so an unanswered internal-only question also enters
        ' this branch. Later blocks that test = "No" are different: an unanswered value does not
        ' satisfy them.
        If Not winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                ' SetVisible(False, text) hides the one answer with that text. The seven blocks in
                ' this branch hide ST-02D through ST-08D from Interior Color one at a time, and
                ' each re-checks the question for Nothing and logs its own history id.
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-02D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' History is written only when the app configuration enables QA script
                    ' history. The first argument is the rule id, followed by the section,
                    ' question and answer captions and the action, so the entry names exactly what
                    ' this block changed. The answer text matches the one given to SetVisible in
                    ' every block, so a change to one must be mirrored in the other.
                    SharedLibrary.AddQAScriptHistory(84517, "Color / Finish", "Interior Color", "ST-02D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-03D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84515, "Color / Finish", "Interior Color", "ST-03D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-04D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84510, "Color / Finish", "Interior Color", "ST-04D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-05D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84516, "Color / Finish", "Interior Color", "ST-05D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-06D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84512, "Color / Finish", "Interior Color", "ST-06D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-07D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84514, "Color / Finish", "Interior Color", "ST-07D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-08D")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84519, "Color / Finish", "Interior Color", "ST-08D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            ' Called only inside the branch where the internal-only answer is not "Yes", and only
            ' after the Interior Color hides. It therefore runs with those answers already hidden,
            ' and it receives the same four arguments this method was given.
            WindowQuestionFiltering_R88325(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' If True makes this group unconditional. Shipping-method filtering and then branding
        ' filtering run on every pass, before the branding-based Door Model hides below. Each
        ' action gets a fresh CustomWindowQuestionFilterActionParam wrapping the same
        ' SourceWindow.
        If True Then
            'EXECUTE FILTERS
            CustomAction("RunShippingMethodFiltering", New CustomWindowQuestionFilterActionParam(SourceWindow))
            CustomAction("RunBrandingFiltering", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        ' The Door Model blocks that follow act as a per-branding allow list. Extra survives only
        ' for Classic, Plus for Classic or Nuance, Impression and Select for Standard, Pro for
        ' Nuance, and Deluxe and WS for Omega. For example, branding "Nuance" hides Extra,
        ' Impression, Select, Deluxe and WS and leaves Plus and Pro. Any branding other than these
        ' four, including an empty answer, hides all seven.
        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Classic" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                ' Each Door Model hide is skipped when the window has no Door Model question, so
                ' branding has no effect on such windows here.
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Extra")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59288, "Garden", "Door Model", "Extra", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Both inequalities must hold, so Plus is hidden only when branding is neither Classic nor
        ' Nuance.
        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Classic" AndAlso
            Not winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Plus")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59291, "Garden", "Door Model", "Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Impression")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59289, "Garden", "Door Model", "Impression", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Series 23 is required in addition to a non-Standard branding. For any other series,
        ' Prima and Eclispe are left untouched by this method, even though the other Door Model
        ' rules still apply.
        If winProps.iSeriesID = 23 AndAlso
            Not winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Prima")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88552, "Garden", "Door Model", "Prima", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Eclispe")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88553, "Garden", "Door Model", "Eclispe", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Select")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59290, "Garden", "Door Model", "Select", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Pro")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59292, "Garden", "Door Model", "Pro", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Deluxe and WS share one condition, so both disappear together for every branding other
        ' than Omega.
        If Not winProps.QV104_UnitType_ProductBrandingAnswer = "Omega" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Deluxe")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59293, "Garden", "Door Model", "Deluxe", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "WS")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59294, "Garden", "Door Model", "WS", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' VB comparisons are left-associative, so the second clause is (branding = "Classic") =
        ' True, which is the same as branding = "Classic". This block and the next two hide
        ' Security Bar "None" for Classic, Oreana and Omega, each under its own history id. All
        ' three require the internal-only answer to be exactly "No", so an unanswered value leaves
        ' "None" visible.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso
            winProps.QV104_UnitType_ProductBrandingAnswer = "Classic" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
                winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "None")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59836, "Hardware", "Security Bar", "None", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If winProps.QV104_UnitType_ProductBrandingAnswer = "Oreana" AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
                winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "None")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62752, "Hardware", "Security Bar", "None", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If winProps.QV104_UnitType_ProductBrandingAnswer = "Omega" AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
                winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "None")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59840, "Hardware", "Security Bar", "None", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' For Lock Type, Nuance hides only the regular-backplate lock, while Oreana hides both the
        ' regular and the "D" backplate variants. Doubled quotes inside a string literal produce a
        ' literal quote character in the answer text.
        If winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q20_Hardware_LockType IsNot Nothing Then
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ Regular Backplate")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59839, "Hardware", "Lock Type", "Standard w/ Regular Backplate", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If winProps.QV104_UnitType_ProductBrandingAnswer = "Oreana" AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q20_Hardware_LockType IsNot Nothing Then
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ Regular Backplate")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62750, "Hardware", "Lock Type", "Standard w/ Regular Backplate", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q20_Hardware_LockType IsNot Nothing Then
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ ""D"" Backplate")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62751, "Hardware", "Lock Type", "Standard w/ ""D"" Backplate", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' The comparison is strict: a panel width of exactly 16 keeps all ten Steel Sidelite Style
        ' answers, while 17 hides every one of them. No other answer on winProps is consulted for
        ' these hides.
        If winProps.DV63_PanelWidthValue > 16 Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 36")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67905, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 36", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 36 XE")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67908, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 36 XE", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 48")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67909, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 48", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "95 in 1-Panel 48")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67910, "Sidelite Panel", "Steel Sidelite Style", "95 in 1-Panel 48", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 48 XE")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67911, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 48 XE", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel 36 XE Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67912, "Sidelite Panel", "Steel Sidelite Style", "2-Panel 36 XE Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel 48 XE Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67913, "Sidelite Panel", "Steel Sidelite Style", "2-Panel 48 XE Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "3-Panel Scroll Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67914, "Sidelite Panel", "Steel Sidelite Style", "3-Panel Scroll Top", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Craftsman Sidelite")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69751, "Sidelite Panel", "Steel Sidelite Style", "Craftsman Sidelite", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "3-Panel")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69752, "Sidelite Panel", "Steel Sidelite Style", "3-Panel", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' PeepSiteFilter runs only when the internal-only answer is not "Yes" and the glass family
        ' is not "No Glass". An empty glass-family answer does not equal "No Glass", so the filter
        ' also runs when that question is unanswered.
        If Not winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso
            Not winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass" Then
            'EXECUTE FILTERS
            CustomAction("PeepSiteFilter", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        ' These four actions always run, in this order, after the Sidelite rules and before the
        ' Show rules below. Each action gets its own parameter object around the same window.
        If True Then
            'EXECUTE FILTERS
            CustomAction("PrimedAvailable", New CustomWindowQuestionFilterActionParam(SourceWindow))
            CustomAction("ValidateBrickmould", New CustomWindowQuestionFilterActionParam(SourceWindow))
            CustomAction("OutswingExtensionRenaming", New CustomWindowQuestionFilterActionParam(SourceWindow))
            CustomAction("RenameDynastie", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        ' Passes True and logs QAHistoryActions.Show, the inverse of the hide blocks. When the
        ' internal-only answer is "Yes", Outswing is made visible. Because this block sits after
        ' every custom action in the method, it is applied after them.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q51_UnitType_SwingOrientation IsNot Nothing Then
                winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(True, "Outswing")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(47014, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Laminated is removed from both the door and the sidelite glass-strength questions unless
        ' the internal-only answer is "Yes". The two questions are null-checked separately, so a
        ' window that has only one of them still gets that one filtered.
        If Not winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q147_DoorPanel_StandardGlassStrength IsNot Nothing Then
                winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Laminated")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57032, "Door Panel", "Standard Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q148_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Answers.SetVisible(False, "Laminated")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57033, "Sidelite Panel", "Sidelite Standard Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Evaluated with Not binding tighter than AndAlso, and AndAlso tighter than OrElse:
        ' (iPConf = Undefined AndAlso not "Yes") OrElse (base type <> SliderDoor AndAlso iPConf <>
        ' Undefined AndAlso (answer <> "Yes") = True). In effect the answer must not be "Yes", and
        ' either the configuration is Undefined or the base type is not a slider door. For
        ' example, a defined configuration on a SliderDoor with answer "No" fails both halves, so
        ' Box to Box - Modular stays visible.
        If winProps.iPConf = ProductConfigurations.Undefined AndAlso
            Not winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" OrElse
            winProps.iBasePType <> ProductTypes.SliderDoor AndAlso
            winProps.iPConf <> ProductConfigurations.Undefined AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" = True Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
                winProps.Q47_UnitType_MullingConstructionMethod.Answers.SetVisible(False, "Box to Box - Modular")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57732, "Unit Type", "Mulling Construction Method", "Box to Box - Modular", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' conditionMet is built as a short-circuit OR over five cached slab-width conditions,
        ' followed by a MasterGrain/Fir test, and each step runs only while the result is still
        ' False. For example, with answer "No", width 24 False and width 28 True, widths 29, 30
        ' and 32 are never queried and their CFNotSet flags stay set. With any answer other than
        ' "No", no custom condition is called and only the MasterGrain/Fir test decides.
        Dim conditionMet As Boolean
        conditionMet = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        If conditionMet Then
            ' CFNotSet_ marks a condition as not yet evaluated on this winProps. The
            ' CustomCondition result is stored in CF_ and the flag is cleared, so any later check
            ' of the same condition on the same winProps reads the stored value. Because the flag
            ' is cleared only after the result is stored, a CustomCondition that throws leaves the
            ' flag set, and the next check calls it again instead of reading an unset CF_ value.
            If winProps.CFNotSet_IsSlabCallWidth24 Then
                winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth24 = False
            End If
            conditionMet = winProps.CF_IsSlabCallWidth24
        End If
        ' Each fallback repeats the "No" test rather than reusing conditionMet, because
        ' conditionMet now holds the previous width result, not the internal-only check.
        If Not conditionMet Then
            conditionMet = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth28 Then
                    winProps.CF_IsSlabCallWidth28 = CustomCondition("IsSlabCallWidth28", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth28 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth28
            End If
        End If
        If Not conditionMet Then
            conditionMet = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth29 Then
                    winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth29 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth29
            End If
        End If
        If Not conditionMet Then
            conditionMet = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth30 Then
                    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth30 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth30
            End If
        End If
        If Not conditionMet Then
            conditionMet = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth32 Then
                    winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth32 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth32
            End If
        End If
        ' This final fallback needs no custom condition. Manufacturer MasterGrain with texture Fir
        ' is enough to hide the 2 3/4 backset, even when the internal-only answer is not "No".
        If Not conditionMet Then
            conditionMet = (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso
                winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Fir")
        End If
        ' Hides the 2 3/4 bore backset when any of the six alternatives above held.
        If conditionMet Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q200_Hardware_BoreBackset IsNot Nothing Then
                winProps.Q200_Hardware_BoreBackset.Answers.SetVisible(False, "2 3/4""")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(46162, "Hardware", "Bore Backset", "2 3/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' conditionMet is reassigned outright here, so the previous chain's result does not carry
        ' over. This second OR chain queries widths 34, 36, 35 and 42 in that order, each only
        ' while the texture is not Fir and the internal-only answer is "No". Texture Fir therefore
        ' fails every step without calling any condition, and the 2 3/8 backset stays visible.
        conditionMet = (Not winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Fir" AndAlso
            winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        If conditionMet Then
            ' Same caching rule as the first chain: CustomCondition is called at most once per
            ' condition for this winProps, and later passes read CF_IsSlabCallWidth34 directly.
            If winProps.CFNotSet_IsSlabCallWidth34 Then
                winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth34 = False
            End If
            conditionMet = winProps.CF_IsSlabCallWidth34
        End If
        If Not conditionMet Then
            conditionMet = (Not winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Fir" AndAlso
                winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth36 Then
                    winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth36 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth36
            End If
        End If
        If Not conditionMet Then
            conditionMet = (Not winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Fir" AndAlso
                winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth35 Then
                    winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth35 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth35
            End If
        End If
        If Not conditionMet Then
            conditionMet = (Not winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Fir" AndAlso
                winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth42
            End If
        End If
        ' Hides the 2 3/8 backset when any of the four width conditions held. The two backset
        ' rules are independent, so a window can lose both backsets if conditions in both chains
        ' are met.
        If conditionMet Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q200_Hardware_BoreBackset IsNot Nothing Then
                winProps.Q200_Hardware_BoreBackset.Answers.SetVisible(False, "2 3/8""")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(46166, "Hardware", "Bore Backset", "2 3/8""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' The remaining blocks only show answers, and all are gated on an internal-only answer of
        ' exactly "Yes".
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(True, "Flat Resin Glass Moulding")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(52905, "Sidelite Panel", "Sidelite Glass Moulding", "Flat Resin Glass Moulding", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' The inner test asks whether the sidelite glass-size answer is non-empty and contains
        ' OVAL in any letter case. IsNullOrEmpty runs first, so IndexOf is never called on
        ' Nothing. The outer Not inverts the test, so an empty or missing size counts as not oval.
        ' For example, a size answer of "22x64 Oval" gives IndexOf >= 0, and PVC Interior /
        ' Aluminum Ext is not shown.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso
            Not (Not String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) AndAlso
            winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(True, "PVC Interior / Aluminum Ext")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(52906, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Shows the PVC/PVC sidelite moulding and the flat resin door moulding together. Unlike
        ' the aluminum-exterior option, these have no glass-size restriction.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(True, "PVC Interior / PVC Exterior")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(52907, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            'QUESTION FILTERING FOR WINDOW QUESTION
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(True, "Flat Resin Glass Moulding")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(52901, "Door Panel", "Glass Moulding", "Flat Resin Glass Moulding", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

    End Sub

End Class
