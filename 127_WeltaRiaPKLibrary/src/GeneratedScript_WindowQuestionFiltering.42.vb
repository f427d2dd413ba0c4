' Applies one batch of question-filtering rules to a window's question set. Each rule reads the
' current answers, series, product type and dimensions held on winProps, and when it matches it
' either hides single answer options, shows or unlocks whole questions, or hands off to another
' filtering routine of the same partial class. The rules run strictly top to bottom and share one
' Boolean. Every option hide here is one-way, so no later rule in this method can bring a hidden
' option back. Two custom conditions are computed lazily through CustomCondition and cached on
' winProps, so later rules reuse the first result. When the app configuration allows it, each
' applied action is also logged to the window's QA script history.
Imports WeltaRia.Interface
Imports WeltaRia.Framework
Imports WeltaRia.Data
Imports WeltaRia.CommonLibrary
Imports QuestionAnswerInterface
Imports ProductLibrary
Imports Common = WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' wrapProps and wsProps are never read here; they are only passed on to the delegated R
    ''' routines. SourceWindow is likewise used only for those calls and for building
    ''' custom-condition parameters. Every rule starts by reassigning flg, so no rule inherits the
    ''' previous result, except where an If Not flg chain deliberately extends one rule.
    ''' </summary>
    <Global.WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S19(ByVal SourceWindow As Global.WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim flg As Boolean

        ' Triple and Laminated sealed units drop Bronze from the glass-type choices. Each action
        ' is guarded by a null check because the question object may be absent for this window; in
        ' that case the rule silently does nothing.
        flg = ((winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit"))
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze")
            ' Logging is gated per call on CanViewQAScriptHistory, so turning that setting off
            ' changes only the history, never the filtering itself.
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65084, "Glass", "Glass Type", "Bronze", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Same glazing methods as above, but the Bronze Low-E/Argon option survives when the
        ' internal-only additional-options answer is "Yes". Any other answer, including an empty
        ' or unanswered one, hides it.
        flg = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        flg = flg OrElse (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit")
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze, Low-E/Argon")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(11358, "Glass", "Glass Type", "Bronze, Low-E/Argon", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        flg = ((winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit"))
        ' Clear and Grey are hidden together under one test. The inner null checks are repeated
        ' because each hide is an independent action.
        If flg Then
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Clear")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(11359, "Glass", "Glass Type", "Clear", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
            End If
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(11362, "Glass", "Glass Type", "Grey", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
            End If
        End If
        ' Mirrors the Bronze Low-E/Argon rule for the Grey Low-E/Argon option, with the same
        ' internal-only exemption.
        flg = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        flg = flg OrElse (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit")
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey, Low-E/Argon")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(11363, "Glass", "Glass Type", "Grey, Low-E/Argon", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' The internal blinds option follows the plain Triple/Laminated test, with no
        ' internal-only exemption.
        flg = ((winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit"))
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Internal Blinds (Raise/Lower, TIlt)")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13771, "Glass", "Glass Type", "Internal Blinds (Raise/Lower, TIlt)", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Together with the next rule, exactly one Glass Strength option is hidden on each run
        ' when the question exists. Tempered goes for a Laminated sealed unit; Laminated goes for
        ' any other glazing method, including one not yet answered.
        flg = winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit"
        If flg AndAlso winProps.Q280_Glass_GlassStrength IsNot Nothing Then
            winProps.Q280_Glass_GlassStrength.Answers.SetVisible(False, "Tempered")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(58415, "Glass", "Glass Strength", "Tempered", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        flg = winProps.QV279_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit"
        If flg AndAlso winProps.Q280_Glass_GlassStrength IsNot Nothing Then
            winProps.Q280_Glass_GlassStrength.Answers.SetVisible(False, "Laminated")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(12890, "Glass", "Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Door-model names are compared as exact strings, so "Eclispe" matches only an answer
        ' stored with that same spelling. Changing either side breaks the match here and in the
        ' LowE-PLUS chain further down.
        flg = winProps.QV258_Garden_DoorModelAnswer = "Pro"
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Deluxe"))
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Extra"))
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Select"))
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Eclispe"))
        If flg Then
            ' The delegated routine runs inline, so whatever it changes is in place before the
            ' rules that follow are evaluated.
            WindowQuestionFiltering_R59298(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Only the Thermoplastic series qualifies, and only with one of the seven thermo or single
        ' glazing methods listed. Both panel-thickness questions are then shown and unlocked
        ' independently, so a missing one does not block the other.
        flg = winProps.iSeriesID = eSeries.Thermoplastic AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior")))
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior")))
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single")))
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo")))
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo")))
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")))
        If flg Then
            If winProps.Q281_Glass_ExteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Visible = True
                winProps.Q281_Glass_ExteriorPanelGlassThickness.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73166, "Glass", "Exterior Panel Glass Thickness", "", SharedLibrary.QAHistoryActions.SetVisibleOrUnLocked, "", winProps.oWindow)
            End If
            If winProps.Q282_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                winProps.Q282_Glass_InteriorPanelGlassThickness.Visible = True
                winProps.Q282_Glass_InteriorPanelGlassThickness.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73167, "Glass", "Interior Panel Glass Thickness", "", SharedLibrary.QAHistoryActions.SetVisibleOrUnLocked, "", winProps.oWindow)
            End If
        End If
        ' The next four rules split the same glazing methods by pane. Methods with a thermo
        ' exterior go to R83446, thermo interior to R83449, single exterior to R83453 and single
        ' interior to R83447. A method naming both panes runs two routines; for example, "Thermo
        ' Exterior & Interior" triggers R83446 and then R83449. Unlike the panel-thickness rule,
        ' these rules ignore the series.
        flg = winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo"))
        If flg Then
            WindowQuestionFiltering_R83446(SourceWindow, wrapProps, winProps, wsProps)
        End If
        flg = winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo"))
        If flg Then
            WindowQuestionFiltering_R83449(SourceWindow, wrapProps, winProps, wsProps)
        End If
        flg = winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior"
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"))
        If flg Then
            WindowQuestionFiltering_R83453(SourceWindow, wrapProps, winProps, wsProps)
        End If
        flg = winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior"))
        flg = (flg OrElse (winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single"))
        If flg Then
            WindowQuestionFiltering_R83447(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Internal-only "Yes" on either the Thermodor or the Thermoplastic series hands off to
        ' R73170.
        flg = winProps.iSeriesID = eSeries.Thermodor AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        flg = (flg OrElse ((winProps.iSeriesID = eSeries.Thermoplastic) AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")))
        If flg Then
            WindowQuestionFiltering_R73170(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Five series share R88494, whatever the product type or answers.
        flg = winProps.iSeriesID = eSeries.BetterBilt
        flg = (flg OrElse (winProps.iSeriesID = eSeries.PremierPlus))
        flg = (flg OrElse (winProps.iSeriesID = eSeries.Preferred))
        flg = (flg OrElse (winProps.iSeriesID = eSeries.NewConst))
        flg = (flg OrElse (winProps.iSeriesID = eSeries.PrairieHC))
        If flg Then
            WindowQuestionFiltering_R88494(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Entry product type with one of four series goes to R88493. The next rule uses the same
        ' series with the Side type, so a single window triggers at most one of R88493 and R88491.
        flg = winProps.iPType = ProductTypes.Entry AndAlso winProps.iSeriesID = eSeries.GardenElite
        flg = (flg OrElse (winProps.iPType = ProductTypes.Entry AndAlso (winProps.iSeriesID = eSeries.GardenSelect)))
        flg = (flg OrElse (winProps.iPType = ProductTypes.Entry AndAlso (winProps.iSeriesID = eSeries.GardenExtra)))
        flg = (flg OrElse (winProps.iPType = ProductTypes.Entry AndAlso (winProps.iSeriesID = eSeries.Goodrich)))
        If flg Then
            WindowQuestionFiltering_R88493(SourceWindow, wrapProps, winProps, wsProps)
        End If
        flg = winProps.iPType = ProductTypes.Side AndAlso winProps.iSeriesID = eSeries.GardenElite
        flg = (flg OrElse (winProps.iPType = ProductTypes.Side AndAlso (winProps.iSeriesID = eSeries.GardenSelect)))
        flg = (flg OrElse (winProps.iPType = ProductTypes.Side AndAlso (winProps.iSeriesID = eSeries.GardenExtra)))
        flg = (flg OrElse (winProps.iPType = ProductTypes.Side AndAlso (winProps.iSeriesID = eSeries.Goodrich)))
        If flg Then
            WindowQuestionFiltering_R88491(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Both thermo series get R88495 unconditionally. This is in addition to any R73170 call
        ' made above for internal-only users.
        flg = winProps.iSeriesID = eSeries.Thermodor
        flg = (flg OrElse (winProps.iSeriesID = eSeries.Thermoplastic))
        If flg Then
            WindowQuestionFiltering_R88495(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' The null/empty test must come first, because AndAlso short-circuits and IndexOf is then
        ' never called on a missing base product type. The match is a case-insensitive substring
        ' test, so any base type containing "Sliding" anywhere qualifies. The rule also requires a
        ' "Glass Only" unit and an internal-only answer of "Yes".
        flg = (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        flg = flg AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only"
        flg = flg AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If flg AndAlso winProps.Q293_Glass_DMAGlassVintage IsNot Nothing Then
            winProps.Q293_Glass_DMAGlassVintage.Visible = True
            winProps.Q293_Glass_DMAGlassVintage.Locked = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69281, "Glass", "DMA Glass Vintage", "", SharedLibrary.QAHistoryActions.SetVisibleOrUnLocked, "", winProps.oWindow)
        End If
        ' Same sliding, internal-only gate for "Screen Only" units. Here the screen vintage
        ' question is only made visible, not unlocked, unlike the glass vintage above.
        flg = (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        flg = flg AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only"
        flg = flg AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If flg AndAlso winProps.Q294_Screen_DMAScreenVintage IsNot Nothing Then
            winProps.Q294_Screen_DMAScreenVintage.Visible = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(72413, "Screen", "DMA Screen Vintage", "", SharedLibrary.QAHistoryActions.SetVisibleOrUnLocked, "", winProps.oWindow)
        End If
        ' Adds the condition that the screen vintage answer is "Pre 2005", which removes the H3
        ' handle-height option.
        flg = (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        flg = flg AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only"
        flg = flg AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        flg = flg AndAlso winProps.QV295_Screen_DMAScreenVintageAnswer = "Pre 2005"
        If flg AndAlso winProps.Q263_Screen_ScreenHandleHeight IsNot Nothing Then
            winProps.Q263_Screen_ScreenHandleHeight.Answers.SetVisible(False, "H3")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(72418, "Screen", "Screen Handle Height", "H3", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Thermoplastic splits on the internal-only answer. Users without "Yes" lose the "Insulbar
        ' Frame" option, while internal users get the whole question shown and unlocked by the
        ' next rule. The null check is folded into flg, so the If needs no second test.
        flg = winProps.iSeriesID = eSeries.Thermoplastic AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        flg = flg AndAlso winProps.Q296_Frame_LumaFrameVintage IsNot Nothing
        If flg Then
            winProps.Q296_Frame_LumaFrameVintage.Answers.SetVisible(False, "Insulbar Frame")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80092, "Frame", "Luma Frame Vintage", "Insulbar Frame", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        flg = winProps.iSeriesID = eSeries.Thermoplastic AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        flg = flg AndAlso winProps.Q296_Frame_LumaFrameVintage IsNot Nothing
        If flg Then
            winProps.Q296_Frame_LumaFrameVintage.Visible = True
            winProps.Q296_Frame_LumaFrameVintage.Locked = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80094, "Frame", "Luma Frame Vintage", "", SharedLibrary.QAHistoryActions.SetVisibleOrUnLocked, "", winProps.oWindow)
        End If
        flg = winProps.iSeriesID = eSeries.Preferred
        flg = (flg OrElse (winProps.iSeriesID = eSeries.GardenElite))
        If flg Then
            WindowQuestionFiltering_R88496(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' A glass type that is still "Unanswered" hides the whole Glass Strength question. This
        ' comes on top of the option hiding done earlier.
        flg = winProps.QV18_Glass_GlassTypeAnswer = "Unanswered"
        If flg AndAlso winProps.Q280_Glass_GlassStrength IsNot Nothing Then
            winProps.Q280_Glass_GlassStrength.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13591, "Glass", "Glass Strength", "", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' This chain hides "Prime LowE" whenever ISUSACLIENTONCADPRICELIST is false, whatever the
        ' glazing method. When the condition is true, it hides the option only for a Laminated
        ' sealed unit. Example: with "Triple - Sealed Unit" and the condition true, the first
        ' block gives False because the method is Triple. The Double block does not match, the
        ' Triple block gives Not True = False, and the Laminated test fails, so the option stays.
        flg = winProps.QV279_Glass_GlazingMethodAnswer <> "Double - Sealed Unit"
        flg = flg AndAlso (winProps.QV279_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit")
        If flg Then
            ' CFNotSet works as a cache-miss flag. The custom condition is evaluated at most once,
            ' stored in CF_ISUSACLIENTONCADPRICELIST, and the flag is cleared so later blocks read
            ' the stored value. The same pattern is repeated in each branch because any one of
            ' them may be the first to need the value.
            If winProps.CFNotSet_ISUSACLIENTONCADPRICELIST Then
                winProps.CF_ISUSACLIENTONCADPRICELIST = CustomCondition("ISUSACLIENTONCADPRICELIST", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_ISUSACLIENTONCADPRICELIST = False
            End If
            flg = Not winProps.CF_ISUSACLIENTONCADPRICELIST
        End If
        If Not flg Then
            flg = winProps.QV279_Glass_GlazingMethodAnswer = "Double - Sealed Unit"
            If flg Then
                If winProps.CFNotSet_ISUSACLIENTONCADPRICELIST Then
                    winProps.CF_ISUSACLIENTONCADPRICELIST = CustomCondition("ISUSACLIENTONCADPRICELIST", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_ISUSACLIENTONCADPRICELIST = False
                End If
                flg = Not winProps.CF_ISUSACLIENTONCADPRICELIST
            End If
        End If
        If Not flg Then
            flg = winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
            If flg Then
                If winProps.CFNotSet_ISUSACLIENTONCADPRICELIST Then
                    winProps.CF_ISUSACLIENTONCADPRICELIST = CustomCondition("ISUSACLIENTONCADPRICELIST", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_ISUSACLIENTONCADPRICELIST = False
                End If
                flg = Not winProps.CF_ISUSACLIENTONCADPRICELIST
            End If
        End If
        ' A Laminated sealed unit hides the option regardless of the custom condition.
        If Not flg Then
            flg = winProps.QV279_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit"
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Prime LowE")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(90446, "Glass", "Glass Type", "Prime LowE", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Bronze is hidden for the Cambered Top and Round Top door models. Otherwise it is hidden
        ' when IsSliderExactWidth8 holds. That condition is evaluated only when the model is
        ' neither, and it is cached the same way as above. Bronze may already be hidden by the
        ' first rule; this hide is logged under its own history id.
        flg = winProps.QV258_Garden_DoorModelAnswer = "Cambered Top"
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Round Top"))
        If Not flg Then
            If winProps.CFNotSet_IsSliderExactWidth8 Then
                winProps.CF_IsSliderExactWidth8 = CustomCondition("IsSliderExactWidth8", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSliderExactWidth8 = False
            End If
            flg = winProps.CF_IsSliderExactWidth8
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13620, "Glass", "Glass Type", "Bronze", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' For Clear, the width condition is consulted only when the internal-only answer is not
        ' "Yes". Cambered Top and Round Top still hide Clear regardless of that answer.
        flg = winProps.QV258_Garden_DoorModelAnswer = "Cambered Top"
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Round Top"))
        If Not flg Then
            flg = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
            If flg Then
                If winProps.CFNotSet_IsSliderExactWidth8 Then
                    winProps.CF_IsSliderExactWidth8 = CustomCondition("IsSliderExactWidth8", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSliderExactWidth8 = False
                End If
                flg = winProps.CF_IsSliderExactWidth8
            End If
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Clear")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13624, "Glass", "Glass Type", "Clear", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Grey uses exactly the Bronze test, reusing the cached width condition when an earlier
        ' rule has already set it.
        flg = winProps.QV258_Garden_DoorModelAnswer = "Cambered Top"
        flg = (flg OrElse (winProps.QV258_Garden_DoorModelAnswer = "Round Top"))
        If Not flg Then
            If winProps.CFNotSet_IsSliderExactWidth8 Then
                winProps.CF_IsSliderExactWidth8 = CustomCondition("IsSliderExactWidth8", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSliderExactWidth8 = False
            End If
            flg = winProps.CF_IsSliderExactWidth8
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13629, "Glass", "Glass Type", "Grey", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' Any series outside these ten hides LowE-PLUS at once; Thermodor is one example. For the
        ' listed series, the If Not flg chain tries specific series/model and series/size/glazing
        ' combinations in turn and stops at the first one that matches.
        flg = winProps.iSeriesID <> eSeries.NewConst
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.PrairieHC)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.Goodrich)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.Preferred)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.BetterBilt)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.GardenExtra)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.GardenSelect)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.Thermoplastic)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.PremierPlus)
        flg = flg AndAlso (winProps.iSeriesID <> eSeries.GardenElite)
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.BetterBilt AndAlso winProps.QV258_Garden_DoorModelAnswer = "Eclispe"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.PrairieHC AndAlso winProps.QV258_Garden_DoorModelAnswer = "Select"
        End If
        If Not flg Then
            ' For these series, the trigger is a negative call width (or call height in the blocks
            ' below) combined with a Triple sealed unit.
            flg = winProps.iSeriesID = eSeries.BetterBilt AndAlso winProps.DV43_CallWidthValue < 0
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.PremierPlus AndAlso winProps.DV43_CallWidthValue < 0
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.GardenExtra AndAlso winProps.DV45_CallHeightValue < 0
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.BetterBilt AndAlso winProps.DV45_CallHeightValue < 0
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.GardenExtra AndAlso winProps.QV258_Garden_DoorModelAnswer = "Eclispe"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.Goodrich AndAlso winProps.DV45_CallHeightValue < 0
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.GardenExtra AndAlso winProps.QV258_Garden_DoorModelAnswer = "Select"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.GardenExtra AndAlso winProps.QV258_Garden_DoorModelAnswer = "Pro"
        End If
        ' This is the last fallback: any listed series other than Thermoplastic, with a Triple
        ' sealed unit and an internal-only answer other than "Yes". As a result, Thermoplastic
        ' never hides LowE-PLUS through this chain.
        If Not flg Then
            flg = winProps.iSeriesID <> eSeries.Thermoplastic
            flg = flg AndAlso winProps.iSeriesID <> eSeries.Thermodor AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
            flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "LowE-PLUS")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85862, "Glass", "Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' A second, independent LowE-PLUS rule hides the option for every glazing method except
        ' these four, including an unanswered one. Any one of the three LowE-PLUS rules is enough
        ' to hide it.
        flg = winProps.QV279_Glass_GlazingMethodAnswer <> "Double - Sealed Unit"
        flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer <> "Thermo Exterior Single Interior"
        flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer <> "Thermo Exterior & Interior"
        flg = flg AndAlso winProps.QV279_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit"
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "LowE-PLUS")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85864, "Glass", "Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
        ' BetterBilt and PremierPlus use 97.4375 for both sill types, so their sill answer makes
        ' no difference. NewConst and Preferred use 95.6875 with "All PVC Sill" and 95.375
        ' otherwise. Example: Preferred at 95.5 with "All PVC Sill" fails the 95.6875 test and
        ' skips the other-sill branches, so LowE-PLUS stays. The same height with any other sill
        ' passes the 95.375 test and hides it. The comparisons are strict, so a height exactly at
        ' a threshold does not hide the option.
        flg = winProps.iSeriesID = eSeries.BetterBilt AndAlso winProps.DV16_FrameHeightValue > 97.4375F
        flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill"
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.PremierPlus AndAlso winProps.DV16_FrameHeightValue > 97.4375F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.NewConst AndAlso winProps.DV16_FrameHeightValue > 95.6875F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.Preferred AndAlso winProps.DV16_FrameHeightValue > 95.6875F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.Preferred AndAlso winProps.DV16_FrameHeightValue > 95.375F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.NewConst AndAlso winProps.DV16_FrameHeightValue > 95.375F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.BetterBilt AndAlso winProps.DV16_FrameHeightValue > 97.4375F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill"
        End If
        If Not flg Then
            flg = winProps.iSeriesID = eSeries.PremierPlus AndAlso winProps.DV16_FrameHeightValue > 97.4375F
            flg = flg AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill"
        End If
        If flg AndAlso winProps.Q18_Glass_GlassType IsNot Nothing Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "LowE-PLUS")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(87972, "Glass", "Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.AddValue, "", winProps.oWindow)
        End If
    End Sub
End Class
