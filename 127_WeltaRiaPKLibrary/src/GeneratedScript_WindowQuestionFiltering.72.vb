' Adjusts which Color / Finish questions and answer choices a window's configuration offers, based
' on answers already stored on the WindowInfo_WNF argument. Its single method runs a fixed series
' of independent If blocks from top to bottom. Each block tests answer strings and, when the
' target question object exists, does one of three things: hides or shows the question, hides one
' of its answer choices, or shows and unlocks it. No block has an Else, so a later block can
' override an earlier one on the same question, and the order of the blocks decides the final
' state. When the app configuration allows it, each applied change is also recorded through
' SharedLibrary.AddQAScriptHistory against winProps.oWindow.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Reads answers only from winProps and changes the question objects reached through it. It
    ''' never resets a question first, so any Visible, Locked or answer-choice state set before the
    ''' call stays unless a block here changes it. Every block has the same shape: a condition, a
    ''' Nothing guard on the target question, the change, then an optional history entry.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub WindowQuestionFiltering_S28(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
' VB "=" on strings treats Nothing like an empty string, so an unset answer simply fails this test
' instead of throwing. The same paint answer is tested again further down to hide Q390 and Q391.
If (winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
' The guard skips both the change and the history entry when this window has no such question, so
' an absent question leaves no log record.
If Not winProps.Q389_ColorFinish_InteriorSlabColor Is Nothing Then
winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False

        ' Logging happens only after the change and only when CanViewQAScriptHistory is true. The
        ' arguments are a number that differs for every call in this method, the section, the
        ' question caption, the affected answer text (empty when the whole question changes), and
        ' whether the item was hidden or shown.
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9140, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Hides only the "Primed" choice of Q389 and leaves the question itself as it was.
If (winProps.QV164_ColorFinish_ColorAnswer = "White #141") Then
If Not winProps.Q389_ColorFinish_InteriorSlabColor Is Nothing Then
winProps.Q389_ColorFinish_InteriorSlabColor.Answers.SetVisible(False, "Primed")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(7978, "Color / Finish", "Interior Slab Color", "Primed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Both tests must hold. With a "Steel" slab and the color "Primed", the "White #141" choice is
' removed from Q389, which mirrors the block above.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" AndAlso winProps.QV164_ColorFinish_ColorAnswer = "Primed") Then
If Not winProps.Q389_ColorFinish_InteriorSlabColor Is Nothing Then
winProps.Q389_ColorFinish_InteriorSlabColor.Answers.SetVisible(False, "White #141")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(7979, "Color / Finish", "Interior Slab Color", "White #141", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Four blocks in a row touch Q390, and the hide for the "Yes (Exterior and Interior Same)" paint
' answer sits between the shows. Suppose Q389 is "Other Gentek Color" and the paint answer is that
' value. The second block hides Q390 and the third shows it again, so it ends visible. If Q389 is
' "Color match" with the same paint answer, Q390 ends hidden.
If (winProps.QV389_ColorFinish_InteriorSlabColorAnswer = "Color match") Then
If Not winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription Is Nothing Then
winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(7731, "Color / Finish", "Interior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Runs after the "Color match" show, so for that answer this hide wins. The two shows that follow
' can still undo it.
If (winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
If Not winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription Is Nothing Then
winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9141, "Color / Finish", "Interior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV389_ColorFinish_InteriorSlabColorAnswer = "Other Gentek Color") Then
If Not winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription Is Nothing Then
winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(7872, "Color / Finish", "Interior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV389_ColorFinish_InteriorSlabColorAnswer = "Reproduction of Color Match") Then
If Not winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription Is Nothing Then
winProps.Q390_ColorFinish_InteriorSlabColorMatchDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(7873, "Color / Finish", "Interior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' In this method Q391 is only ever hidden, never shown. A hide from any of its blocks therefore
' stands for the rest of the call. Here a paint answer of "No", "Exterior" or the same color on
' both sides hides it.
If (winProps.QV325_ColorFinish_PaintAnswer = "No") OrElse _
(winProps.QV325_ColorFinish_PaintAnswer = "Exterior") OrElse _
(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(5856, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' For the Door product type this tests the sidelite glass family and sidelite steel style; for any
' other type it tests the door glass family and slab style. It hides when the family is "No Glass"
' or "Bore No Glass" and the style is not "Executive Panel". For example, a Door with sidelite
' family "No Glass" and sidelite style "Executive Panel" matches no branch, so Q391 is left alone
' here.
If (winProps.iPType <> ProductTypes.Door AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")) OrElse _
(
winProps.iPType = ProductTypes.Door AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) OrElse _
(winProps.iPType <> ProductTypes.Door AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")) OrElse _
(
winProps.iPType = ProductTypes.Door AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) Then
If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(35509, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' "Unanswered" is compared as a literal answer value. An answer that is Nothing or empty does not
' equal it, so that answer does not hide Q391 here.
If (winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Unanswered") OrElse _
(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") Then
If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(52866, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' A "Direct Set Sidelite" venting answer or the Panel product type hides Q391 whatever the other
' answers are.
If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse _
(winProps.iPType = ProductTypes.Panel) Then
If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(52574, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Reads Q391's stored answer, not its visibility, so Q392 can be shown even when Q391 was hidden
' by an earlier block in this same call.
If (winProps.QV391_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "Color match") OrElse _
(winProps.QV391_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "Reproduction of Color Match") OrElse _
(winProps.QV391_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "Other Gentek Color") Then
If Not winProps.Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription Is Nothing Then
winProps.Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(8383, "Color / Finish", "Interior Glass Moulding Color Match Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Exterior counterpart of the earlier paint rule for Q391: here "Interior", rather than
' "Exterior", hides the exterior moulding colors.
If (winProps.QV325_ColorFinish_PaintAnswer = "No") OrElse _
(winProps.QV325_ColorFinish_PaintAnswer = "Interior") OrElse _
(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(52863, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Each branch pairs a glass test with a style test. Door-panel glass is checked against the slab
' style and sidelite glass against the sidelite style, and every branch excludes "Executive Panel"
' and "Dynastie Moulding Pattern". The name tests are substring matches that ignore case, so a
' Novatech name containing "q470" anywhere matches. IsNullOrEmpty comes first and AndAlso
' short-circuits, so IndexOf is never called on Nothing.
If (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse _
(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")) OrElse _
((Not String.IsNullOrEmpty(winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer) AndAlso winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer.IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) OrElse _
(
(Not String.IsNullOrEmpty(winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer.IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) Then
If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(42567, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Uses the same glass tests as the block above but without the style exclusions, and applies them
' to the interior moulding question. For example, "Clear Vent" glazing with an "Executive Panel"
' slab hides Q391 here, while the block above left Q250 untouched.
If (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent") OrElse _
(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent") OrElse _
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer) AndAlso winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer.IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer.IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(54576, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Same condition as the earlier no-glass block for Q391, now hiding the exterior moulding question
' Q250.
If (winProps.iPType <> ProductTypes.Door AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")) OrElse _
(
winProps.iPType = ProductTypes.Door AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) OrElse _
(winProps.iPType <> ProductTypes.Door AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") AndAlso _
(winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")) OrElse _
(
winProps.iPType = ProductTypes.Door AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") AndAlso _
(winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")) Then
If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(52860, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Exterior counterpart of the direct set sidelite or panel rule: either condition hides Q250
' regardless of other answers.
If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse _
(winProps.iPType = ProductTypes.Panel) Then
If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(52572, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' A literal "Unanswered" or "Exterior painted all same color" hides Q250. An answer that is
' Nothing or empty matches neither string.
If (winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Unanswered") OrElse _
(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") Then
If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(5830, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' Accepts the same three answers as the Q392 block, only listed in a different order, which does
' not change an OrElse result.
If (winProps.QV393_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Color match") OrElse _
(winProps.QV393_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Other Gentek Color") OrElse _
(winProps.QV393_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Reproduction of Color Match") Then
If Not winProps.Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription Is Nothing Then
winProps.Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(8378, "Color / Finish", "Exterior Glass Moulding Color Match Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Q395 is shown for "One Screen" here and for "Two Screens" in the next block, and in both cases
' only when the exterior is painted different colors. Any other screen option leaves Q395 as it
' was.
If (winProps.QV304_Screen_ScreenOptionAnswer = "One Screen") AndAlso _
(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") Then
If Not winProps.Q395_ColorFinish_ScreenColor Is Nothing Then
winProps.Q395_ColorFinish_ScreenColor.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9060, "Color / Finish", "Screen Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV304_Screen_ScreenOptionAnswer = "Two Screens") AndAlso _
(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") Then
If Not winProps.Q395_ColorFinish_ScreenColor Is Nothing Then
winProps.Q395_ColorFinish_ScreenColor.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9063, "Color / Finish", "Screen Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' One condition drives three separate changes, each with its own Nothing guard. A missing Q162
' therefore does not stop the answer-choice hides on Q246 and Q248.
If (winProps.iPType = ProductTypes.Panel) Then
If Not winProps.Q162_ColorFinish_Color Is Nothing Then
winProps.Q162_ColorFinish_Color.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9332, "Color / Finish", "Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If

' Hides just the "Exterior painted different colors" choice; the other choices of Q246 keep their
' current visibility.
If Not winProps.Q246_ColorFinish_ExteriorPaintColor Is Nothing Then
winProps.Q246_ColorFinish_ExteriorPaintColor.Answers.SetVisible(False, "Exterior painted different colors")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9231, "Color / Finish", "Exterior Paint Color", "Exterior painted different colors", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If

' Interior counterpart: for a panel, only the "Interior painted different colors" choice of Q248
' is hidden.
If Not winProps.Q248_ColorFinish_InteriorPaintColor Is Nothing Then
winProps.Q248_ColorFinish_InteriorPaintColor.Answers.SetVisible(False, "Interior painted different colors")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(9232, "Color / Finish", "Interior Paint Color", "Interior painted different colors", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' The outer parentheses hold both tests, so either answer shows Q397. Unlike the moulding
' description rules, "Other Gentek Color" is not in this list.
If (winProps.QV396_ColorFinish_BrickmouldPaintColorsAnswer = "Reproduction of Color Match" OrElse _
(winProps.QV396_ColorFinish_BrickmouldPaintColorsAnswer = "Color match")) Then
If Not winProps.Q397_ColorFinish_BrickmouldColorDescription Is Nothing Then
winProps.Q397_ColorFinish_BrickmouldColorDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60202, "Color / Finish", "Brickmould Color Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Same two-answer pattern as the brickmould rule, applied to the screen color description.
If (winProps.QV398_ColorFinish_ScreenColorAnswer = "Reproduction of Color Match" OrElse _
(winProps.QV398_ColorFinish_ScreenColorAnswer = "Color match")) Then
If Not winProps.Q399_ColorFinish_ScreenColorDescription Is Nothing Then
winProps.Q399_ColorFinish_ScreenColorDescription.Visible = True

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60263, "Color / Finish", "Screen Color Description", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Inside the parentheses AndAlso joins the tests, so a "Wood" frame alone does not hide "Cream
' White (#137)". It also needs the "Aluminum Capping Clip" moulding answer.
If (winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") OrElse _
(
(winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Wood") AndAlso _
(winProps.QV85_Frame_PVCMultipurposemouldingAnswer = "Aluminum Capping Clip")) Then
If Not winProps.Q256_ColorFinish_FrameOptionsColor Is Nothing Then
winProps.Q256_ColorFinish_FrameOptionsColor.Answers.SetVisible(False, "Cream White (#137)")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(84732, "Color / Finish", "Frame Options Color", "Cream White (#137)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' "<>" treats Nothing as an empty string, so an unset texture counts as different from "Smooth". A
' fiberglass slab with no texture answer therefore still shows staining mode. Setting Locked to
' False makes the shown question editable, and the blocks below follow the same pairing.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth") Then
If Not winProps.Q190_ColorFinish_Stainingmode Is Nothing Then
winProps.Q190_ColorFinish_Stainingmode.Visible = True
winProps.Q190_ColorFinish_Stainingmode.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60612, "Color / Finish", "Staining mode", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Any slab material other than "Fiberglass", including an unset one, loses the "Factory Staining"
' choice.
If (winProps.QV22_UnitType_SlabMaterialAnswer <> "Fiberglass") Then
If Not winProps.Q190_ColorFinish_Stainingmode Is Nothing Then
winProps.Q190_ColorFinish_Stainingmode.Answers.SetVisible(False, "Factory Staining")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61283, "Color / Finish", "Staining mode", "Factory Staining", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' "Factory Staining" shows Q400. "Staining Kit" shows Q191 and Q401 through the next two blocks,
' which test the same pair of answers in swapped order, so those two always appear together.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") Then
If Not winProps.Q400_ColorFinish_Stain Is Nothing Then
winProps.Q400_ColorFinish_Stain.Visible = True
winProps.Q400_ColorFinish_Stain.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60418, "Color / Finish", "Stain", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Staining Kit") Then
If Not winProps.Q191_ColorFinish_StainColor Is Nothing Then
winProps.Q191_ColorFinish_StainColor.Visible = True
winProps.Q191_ColorFinish_StainColor.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60419, "Color / Finish", "Stain Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV190_ColorFinish_StainingmodeAnswer = "Staining Kit") AndAlso _
(winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") Then
If Not winProps.Q401_ColorFinish_StainingKitQuantity Is Nothing Then
winProps.Q401_ColorFinish_StainingKitQuantity.Visible = True
winProps.Q401_ColorFinish_StainingKitQuantity.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(60623, "Color / Finish", "Staining Kit Quantity", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Shows the single factory stain color only for "Yes (Interior and Exterior)". The split and
' one-sided stain answers are handled by the next two blocks.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") Then
If Not winProps.Q403_ColorFinish_FactoryStainColor Is Nothing Then
winProps.Q403_ColorFinish_FactoryStainColor.Visible = True
winProps.Q403_ColorFinish_FactoryStainColor.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61535, "Color / Finish", "Factory Stain Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' In VB AndAlso binds tighter than OrElse, so this reads as fiberglass and factory staining and
' either "Stain Interior Only" or the "different" answer. For example, "Yes (Interior and Exterior
' different)" satisfies both this block and the next one, so both the interior and the exterior
' stain colors are shown.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer = "Stain Interior Only") OrElse _
(
(winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior different)")) Then
If Not winProps.Q404_ColorFinish_InteriorStainColor Is Nothing Then
winProps.Q404_ColorFinish_InteriorStainColor.Visible = True
winProps.Q404_ColorFinish_InteriorStainColor.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61536, "Color / Finish", "Interior Stain Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Same shape as the interior rule, accepting "Stain Exterior Only" or the "different" answer.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer = "Stain Exterior Only") OrElse _
(
(winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior different)")) Then
If Not winProps.Q405_ColorFinish_ExteriorStainColor Is Nothing Then
winProps.Q405_ColorFinish_ExteriorStainColor.Visible = True
winProps.Q405_ColorFinish_ExteriorStainColor.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61537, "Color / Finish", "Exterior Stain Color", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Nothing and empty paint answers differ from all three excluded strings, so they pass. For
' example, a fiberglass slab with the paint answer "Exterior" or "Yes (Exterior and Interior
' Same)" shows Q406.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "No") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "Interior") Then
If Not winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting.Visible = True
winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61541, "Color / Finish", "Exterior Fiberglass Slab Painting", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' This block and the next have complementary conditions, so each call hides exactly one of the "No
' Paint" and "Stained" choices in Q406 when Q406 exists. "Stain Exterior Only" hides "No Paint";
' "Stain Interior Only" or an unset stain answer hides "Stained". Neither block makes the other
' choice visible again.
If (winProps.QV402_ColorFinish_StainAnswer = "Stain Exterior Only") OrElse _
(winProps.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") Then
If Not winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting.Answers.SetVisible(False, "No Paint")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(65008, "Color / Finish", "Exterior Fiberglass Slab Painting", "No Paint", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

If (winProps.QV402_ColorFinish_StainAnswer <> "Stain Exterior Only") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)") Then
If Not winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
winProps.Q406_ColorFinish_ExteriorFiberglassSlabPainting.Answers.SetVisible(False, "Stained")

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(65009, "Color / Finish", "Exterior Fiberglass Slab Painting", "Stained", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

' By operator precedence there are two alternatives. The first is fiberglass with a paint answer
' other than "No", "Unanswered" or "Interior". The second is fiberglass with factory staining and
' a stain answer other than "No" or "Stain Interior Only". Both also require the exterior to be
' painted different colors.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "No") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered") AndAlso _
(winProps.QV325_ColorFinish_PaintAnswer <> "Interior") AndAlso _
(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") OrElse _
(
(winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer <> "No") AndAlso _
(winProps.QV402_ColorFinish_StainAnswer <> "Stain Interior Only") AndAlso _
(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors")) Then
If Not winProps.Q407_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then
winProps.Q407_ColorFinish_ExteriorGlassMouldingPainting.Visible = True
winProps.Q407_ColorFinish_ExteriorGlassMouldingPainting.Locked = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61704, "Color / Finish", "Exterior Glass Moulding Painting", "", SharedLibrary.QAHistoryActions.View, "", winProps.oWindow)
        End If
End If
End If

' Placed last, so for a fiberglass slab with no glass its hide overrides the show just above.
' Precedence groups it as fiberglass with door glass "No Glass", or fiberglass with "Steel
' Sidelite" and sidelite glass "No Glass". Unlike the earlier no-glass rules, "Bore No Glass" is
' not tested here.
If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse _
(winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso _
(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite") AndAlso _
(winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") Then
If Not winProps.Q407_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then
winProps.Q407_ColorFinish_ExteriorGlassMouldingPainting.Visible = False

        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(61995, "Color / Finish", "Exterior Glass Moulding Painting", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
End If
End If

End Sub
End Class
