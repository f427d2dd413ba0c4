' Applies one batch of answer-visibility rules to a single window's questions. Each rule tests the
' window's series, product type, current answer texts and cached custom conditions held in
' winProps. It then hides individual answers or whole questions, or shows and unlocks one, and for
' some cases hands off to further rule methods of this class. The rules run top to bottom against
' the shared winProps state, so a later rule sees whatever earlier rules and the nested rule calls
' changed. Custom conditions are computed lazily through CustomCondition and cached on winProps
' behind a not-set flag, so each is evaluated at most once here however many rules consult it.
' When the configuration allows script history, each action also records an entry with its numeric
' id, section, question and answer against winProps.oWindow.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Private Methods"

    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_S23(ByVal SourceWindow As AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF,
                              ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' Scratch result shared by several rules below. It is reassigned at the start of each rule
        ' that uses it, so a value never carries over from one rule into the next.
        Dim bRetValue As Boolean

        ' question Frame_Other Jamb Extension Width
        bRetValue = winProps.iSeriesID = 18 AndAlso DataAccess.EffectiveOrCurrentDate < #12/1/2013#
        If bRetValue Then
            ' Lazy cache: the first rule that needs IsDev calls CustomCondition, stores the result
            ' in CF_IsDev and clears the not-set flag. The identical blocks further down then
            ' reuse the stored value instead of evaluating the condition again.
            If winProps.CFNotSet_IsDev Then
                ' The condition is looked up by its key string and receives a new parameter object
                ' wrapping SourceWindow.
                winProps.CF_IsDev = CustomCondition("IsDev", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsDev = False
            End If
            bRetValue = Not winProps.CF_IsDev
        End If
        ' The fallback runs only when the first alternative failed. This gives OR semantics while
        ' still avoiding the IsDev evaluation when the series/date part is false.
        If Not bRetValue Then
            bRetValue = winProps.iSeriesID = 1
        End If

        ' Every action is guarded by a null check on its question object, so a window that lacks
        ' the question simply skips the rule. The answer is identified by its full display text,
        ' and the doubled quotes produce a literal inch mark.
        If bRetValue AndAlso winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
            winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/4"" (Extended to Interior)")

            ' History is written only when the app configuration allows it; the hide itself
            ' happens either way.
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(88385, "Frame", "Other Jamb Extension Width", "10 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Applies to every series 18 window regardless of date or IsDev, so such windows lose the
        ' 10 1/2 inch option even when the rule above did not fire.
        If winProps.iSeriesID = 18 AndAlso winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
            winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/2"" Extended to Interior")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(88395, "Frame", "Other Jamb Extension Width", "10 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Second jamb rule: (before the cutoff and IsDev false) or series neither 1 nor 18.
        ' Example: series 5 after the cutoff is false here, then true at the fallback, so the 10
        ' inch answer is hidden; series 1 after the cutoff stays false throughout.
        bRetValue = DataAccess.EffectiveOrCurrentDate < #12/1/2013#
        If bRetValue Then
            ' Reuses CF_IsDev when the first rule already computed it; otherwise this is where it
            ' is computed.
            If winProps.CFNotSet_IsDev Then
                winProps.CF_IsDev = CustomCondition("IsDev", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsDev = False
            End If
            bRetValue = Not winProps.CF_IsDev
        End If
        If Not bRetValue Then
            ' Unlike the first rule, the fallback here excludes series 1 and 18 instead of
            ' selecting one of them.
            bRetValue = winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18
        End If

        If bRetValue AndAlso winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
            winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(64827, "Frame", "Other Jamb Extension Width", "10"" (Extended to Interior)", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' question Frame_Other Jamb Extension Width
        bRetValue = DataAccess.EffectiveOrCurrentDate < #12/1/2013#
        ' Third jamb rule with no series alternative: the 9 3/4 inch answer is hidden only before
        ' the cutoff and only when IsDev is false. After the cutoff, none of these three rules
        ' ever evaluates IsDev.
        If bRetValue Then
            If winProps.CFNotSet_IsDev Then
                winProps.CF_IsDev = CustomCondition("IsDev", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsDev = False
            End If
            bRetValue = Not winProps.CF_IsDev
        End If

        If bRetValue AndAlso winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
            winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(64828, "Frame", "Other Jamb Extension Width", "9 3/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Keyed on the jamb extension answer value Custom; only the base jamb depth question
        ' object needs to exist for the hide.
        If winProps.QV75_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
            winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "6 5/8""")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(72115, "Frame", "Base Jamb Depth", "6 5/8""", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' For series 18 half doors with a single panel set, the aluminum extension answer of the
        ' exterior frame extension question is removed.
        If winProps.iSeriesID = 18 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" AndAlso winProps.Q317_Frame_LumaExteriorFrameExtension IsNot Nothing Then
            winProps.Q317_Frame_LumaExteriorFrameExtension.Answers.SetVisible(False, "1 3/8 Aluminum Extension")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(84600, "Frame", "Luma Exterior Frame Extension", "1 3/8 Aluminum Extension", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Series 18, 19 or 24 with a real exterior frame extension choice, meaning any answer
        ' other than None or the Unanswered marker, hands off to R84055 with the same shared
        ' state.
        If (winProps.iSeriesID = 18 AndAlso (winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "None" AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "Unanswered")) OrElse
        (winProps.iSeriesID = 19 AndAlso (winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "None" AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "Unanswered")) OrElse
        (winProps.iSeriesID = 24 AndAlso (winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "None" AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer <> "Unanswered")) Then
            ' The nested rules run in the middle of this sequence, so whatever they change is
            ' already in place for every rule below.
            WindowQuestionFiltering_R84055(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Shows the exterior aluminum base color question for series 1 and 18 before the rules
        ' that follow prune its answers.
        If (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18) AndAlso winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
            winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Visible = True

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(57860, "Base Color", "Exterior Aluminum Base Color", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If

        ' For series 18, Clear Anodized stays available only when the internal-only options answer
        ' is Yes; both No and Unanswered hide it.
        If winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
            winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Clear Anodized")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(84377, "Base Color", "Exterior Aluminum Base Color", "Clear Anodized", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Series 19 and 24 with a center operating panel on either side get the same restriction,
        ' logged under their own id.
        If ((winProps.iSeriesID = 19 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iSeriesID = 19 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) AndAlso
            winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
            winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Clear Anodized")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(86266, "Base Color", "Exterior Aluminum Base Color", "Clear Anodized", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If


        ' Interior counterpart of the series 18 Clear Anodized rule, applied to the interior
        ' aluminum base color question.
        If winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.Q323_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
            winProps.Q323_BaseColor_InteriorAluminumBaseColor.Answers.SetVisible(False, "Clear Anodized")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(84445, "Base Color", "Interior Aluminum Base Color", "Clear Anodized", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Series 24 outside internal-only mode loses three exterior colors. Each hide repeats the
        ' null check, so the three stay independent blocks.
        If winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "White #141")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(89747, "Base Color", "Exterior Aluminum Base Color", "White #141", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Commercial Brown (A19)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(89748, "Base Color", "Exterior Aluminum Base Color", "Commercial Brown (A19)", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Black (A23)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(89749, "Base Color", "Exterior Aluminum Base Color", "Black (A23)", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
                End If
            End If

        End If

        ' Six lock types each require a paint answer other than Unanswered, No or Interior; the
        ' alternatives differ only in the order of those tests. Example: Mortise Two Point with
        ' paint Exterior shows the question, while the same lock with paint Interior leaves it
        ' untouched.
        If (winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior") OrElse
            (winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No") OrElse
            (winProps.QV324_Hardware_LockTypeAnswer = "Level 40 Handle w/ Regular Backplate" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered") OrElse
            (winProps.QV324_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior") OrElse
            (winProps.QV324_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior") OrElse
            (winProps.QV324_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior") Then

            ' Unlocking together with showing lets the user answer the question. The rules below
            ' may still hide its Yes answer afterwards.
            If winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing Then
                winProps.Q326_ColorFinish_PaintMortiseHandle.Visible = True
                winProps.Q326_ColorFinish_PaintMortiseHandle.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(89314, "Color / Finish", "Paint Mortise Handle", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
                End If
            End If
        End If

        ' Tests for exactly No, unlike the many <> Yes checks elsewhere, so an Unanswered
        ' internal-only question does not trigger R86334.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            WindowQuestionFiltering_R86334(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Series 19 or 24 with either mortise lock, outside internal-only mode, delegates to
        ' R84594.
        If (winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point") OrElse
            (winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point") Then
            WindowQuestionFiltering_R84594(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Any of these lock colors hides Yes for painting the mortise handle. Matching is against
        ' the literal texts exactly as written here.
        If (winProps.QV328_Hardware_LockColorAnswer = "Brass" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Brushed Chrome" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Brass PVD Finish" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Oil Rubbed Bronze" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Satin Nickel" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Euro Brass Plated" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Euro Brushed Chrome" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Euro Satin Nickle" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Contemporary Satin Nickle") AndAlso winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing Then
            winProps.Q326_ColorFinish_PaintMortiseHandle.Answers.SetVisible(False, "Yes")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(81383, "Color / Finish", "Paint Mortise Handle", "Yes", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' The two-tone colors with a white interior hide Yes only when paint is Exterior. The
        ' all-black variants hide it for any paint answer.
        If ((winProps.QV328_Hardware_LockColorAnswer = "Black Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        (winProps.QV328_Hardware_LockColorAnswer = "Brown Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        (winProps.QV328_Hardware_LockColorAnswer = "Euro Black Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Euro Black Ext Black Int" OrElse
        (winProps.QV328_Hardware_LockColorAnswer = "Euro Brown Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        (winProps.QV328_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        (winProps.QV328_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Black Ext Black Int" OrElse
        winProps.QV328_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int") AndAlso winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing Then
            winProps.Q326_ColorFinish_PaintMortiseHandle.Answers.SetVisible(False, "Yes")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(82343, "Color / Finish", "Paint Mortise Handle", "Yes", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Each alternative pairs a paint answer with the color answer that applies to it.
        ' IsNullOrEmpty runs first, so StartsWith is never called on Nothing. The prefix test
        ' ignores case under the invariant culture. Example: paint Exterior with an exterior color
        ' starting ST- hides Yes, but paint Exterior with only the interior color starting ST-
        ' does not.
        If ((winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso Not String.IsNullOrEmpty(winProps.QV329_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV329_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse
        (winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso Not String.IsNullOrEmpty(winProps.QV330_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV330_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse
        (winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso Not String.IsNullOrEmpty(winProps.QV331_ColorFinish_PaintColorAnswer) AndAlso winProps.QV331_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse
        (winProps.QV325_ColorFinish_PaintAnswer = "Exterior" AndAlso Not String.IsNullOrEmpty(winProps.QV329_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV329_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse
        (winProps.QV325_ColorFinish_PaintAnswer = "Interior" AndAlso Not String.IsNullOrEmpty(winProps.QV330_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV330_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase))) AndAlso winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing Then
            winProps.Q326_ColorFinish_PaintMortiseHandle.Answers.SetVisible(False, "Yes")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(81828, "Color / Finish", "Paint Mortise Handle", "Yes", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Complete units and panel-only orders delegate to R72311; other unit types skip it.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
            WindowQuestionFiltering_R72311(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Inverted, the interior handle color question stays visible only when paint covers the
        ' interior (Interior or either Yes option) and the slider panel sets include the interior.
        ' Example: paint Yes (Exterior and Interior Same) with panel sets Exterior Only hides it,
        ' and Unanswered paint always hides it.
        If ((winProps.QV325_ColorFinish_PaintAnswer <> "Interior" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)") OrElse (winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Exterior and Interior" AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Interior Only")) AndAlso winProps.Q333_ColorFinish_InteriorHandleColor IsNot Nothing Then
            winProps.Q333_ColorFinish_InteriorHandleColor.Visible = False

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(73620, "Color / Finish", "Interior Handle Color", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Mirror of the rule above for the exterior side: paint must cover the exterior and the
        ' panel sets must include exterior panels, or the question is hidden.
        If ((winProps.QV325_ColorFinish_PaintAnswer <> "Exterior" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)") OrElse (winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Exterior and Interior" AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Exterior Only")) AndAlso winProps.Q334_ColorFinish_ExteriorPanelsInteriorHandleColor IsNot Nothing Then
            winProps.Q334_ColorFinish_ExteriorPanelsInteriorHandleColor.Visible = False

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(73741, "Color / Finish", "Exterior Panels Interior Handle Color", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' White glazing vinyl is hidden in four cases. The first is a paint answer outside
        ' Unanswered, No, Exterior and Interior, in effect either Yes option. The second is both
        ' aluminum base colors answered and neither White (K-1285). The third is a 7 3/4 inch base
        ' jamb. The fourth is a 3 1/2 inch jamb outside internal-only mode.
        If ((winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Exterior" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior") OrElse
            (winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)" AndAlso winProps.QV335_BaseColor_InteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso winProps.QV335_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") OrElse
            (winProps.QV79_Frame_BaseJambDepthAnswer = "7 3/4""") OrElse (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV79_Frame_BaseJambDepthAnswer = "3 1/2""")) AndAlso winProps.Q336_ColorFinish_GlazingVinylColor IsNot Nothing Then

            winProps.Q336_ColorFinish_GlazingVinylColor.Answers.SetVisible(False, "White")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(70250, "Color / Finish", "Glazing Vinyl Color", "White", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' The client condition IsClientIDR1101 is consulted, and cached on first use, only when
        ' internal-only mode is not Yes.
        bRetValue = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If bRetValue Then
            If winProps.CFNotSet_IsClientIDR1101 Then
                winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDR1101 = False
            End If
            bRetValue = winProps.CF_IsClientIDR1101
        End If

        ' Can hide White again after the rule above. That repeats the hide and, with history
        ' enabled, adds a second entry under another id.
        If bRetValue AndAlso winProps.Q336_ColorFinish_GlazingVinylColor IsNot Nothing Then
            winProps.Q336_ColorFinish_GlazingVinylColor.Answers.SetVisible(False, "White")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(73015, "Color / Finish", "Glazing Vinyl Color", "White", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Uses the window set's series, while the next rule uses the window's own series, so the
        ' two calls are decided independently. A series 18 window in a set with a different series
        ' runs both.
        If wsProps.iWSSeries <> 18 Then
            WindowQuestionFiltering_R87410(SourceWindow, wrapProps, winProps, wsProps)
        End If

        If winProps.iSeriesID = 18 Then
            WindowQuestionFiltering_R87398(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Hides Standard w/ Regular Backplate in three cases. The first is a non-two-panel product
        ' with the tested branding outside internal-only mode. The second is a two-panel slider
        ' outside series 18, wider than 94.25, with that branding. The third is series 23 with
        ' Standard branding. The width test is strict: 94.25 does not qualify, 94.5 does.
        If ((winProps.iPType <> ProductTypes.TwoPanelSlider AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iPType = ProductTypes.TwoPanelSlider AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue > 94.25F AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Standard")) AndAlso winProps.Q20_Hardware_LockType IsNot Nothing Then
            winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ Regular Backplate")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(13756, "Hardware", "Lock Type", "Standard w/ Regular Backplate", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Level 40 with the regular backplate is hidden for four-panel sliders outside series 1
        ' and for three-panel sliders with a center operating panel. It is also hidden for wide
        ' two-panel sliders outside series 18, and for branded series 19 or 24 outside
        ' internal-only mode.
        If ((winProps.iPType = ProductTypes.FourPanelSlider AndAlso winProps.iSeriesID <> 1) OrElse
            (winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse
            (winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse
            (winProps.iPType = ProductTypes.TwoPanelSlider AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue > 94.25F) OrElse
            (winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) AndAlso winProps.Q20_Hardware_LockType IsNot Nothing Then
            winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Level 40 Handle w/ Regular Backplate")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(65770, "Hardware", "Lock Type", "Level 40 Handle w/ Regular Backplate", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Eight alternatives are tried in order, and the chain stops at the first true one. The
        ' cheap type, series and answer checks therefore run before the client condition.
        bRetValue = winProps.iPType = ProductTypes.FourPanelSlider
        If Not bRetValue Then
            bRetValue = winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left"
        End If
        If Not bRetValue Then
            bRetValue = winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right"
        End If
        If Not bRetValue Then
            ' Example: a series 2 window with price list override Slider USD 2016 is decided here,
            ' and IsClientSliderUSD2016 is never evaluated for it.
            bRetValue = winProps.iSeriesID = 2 AndAlso winProps.QV339_UnitType_PriceListOverrideAnswer = "Slider USD 2016"
        End If
        If Not bRetValue Then
            ' For series 2 the client condition is computed on first use and cached.
            bRetValue = winProps.iSeriesID = 2
            If bRetValue Then
                If winProps.CFNotSet_IsClientSliderUSD2016 Then
                    winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientSliderUSD2016 = False
                End If
                bRetValue = winProps.CF_IsClientSliderUSD2016
            End If
        End If
        If Not bRetValue Then
            bRetValue = winProps.iPType = ProductTypes.TwoPanelSlider AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue > 94.25F
        End If
        If Not bRetValue Then
            ' Same cached condition for series 23. A window has a single series, so at most one of
            ' these two branches reaches CustomCondition.
            bRetValue = winProps.iSeriesID = 23
            If bRetValue Then
                If winProps.CFNotSet_IsClientSliderUSD2016 Then
                    winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientSliderUSD2016 = False
                End If
                bRetValue = winProps.CF_IsClientSliderUSD2016
            End If
        End If
        ' Series 23 also qualifies through its price list override or its branding answer, checked
        ' only after the client condition failed.
        If Not bRetValue Then
            bRetValue = winProps.iSeriesID = 23 AndAlso winProps.QV339_UnitType_PriceListOverrideAnswer = "Slider USD 2016"
        End If
        If Not bRetValue Then
            bRetValue = winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance"
        End If

        ' The chain above decides whether Level 40 with the D backplate is hidden.
        If bRetValue AndAlso winProps.Q20_Hardware_LockType IsNot Nothing Then
            winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Level 40 Handle w/ ""D"" Backplate")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(65771, "Hardware", "Lock Type", "Level 40 Handle w/ ""D"" Backplate", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Standard w/ D Backplate uses a width threshold of 94.25 for series 19 but 94.125 for
        ' series 24. Example: a two-panel slider 94.2 wide with the tested branding qualifies in
        ' series 24 but not in series 19. Series 19 or 24 with any other branding always
        ' qualifies.
        If (winProps.iPType = ProductTypes.FourPanelSlider OrElse
            (winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse
            (winProps.iPType = ProductTypes.ThreePanelSlider AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse
            (winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer <> "Nuance") OrElse
            (winProps.iPType = ProductTypes.TwoPanelSlider AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 94.25F AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance") OrElse
            (winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer <> "Nuance") OrElse
            (winProps.iPType = ProductTypes.TwoPanelSlider AndAlso winProps.iSeriesID = 24 AndAlso winProps.DV95_FrameWidthValue > 94.125F AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance") OrElse
            (winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Standard")) AndAlso winProps.Q20_Hardware_LockType IsNot Nothing Then
            winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ ""D"" Backplate")

            ' Logged under its own id, like every other hide in this method.
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(65772, "Hardware", "Lock Type", "Standard w/ ""D"" Backplate", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

    End Sub

#End Region

End Class
