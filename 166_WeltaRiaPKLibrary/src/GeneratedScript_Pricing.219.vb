' Reprices a window's paint modifiers as woodgrain staining when a standard-stain color is picked,
' and gates a further stain-pricing step. In the first method, each block checks whether a visible
' color answer starting with "ST-" covers one group of parts. If it does, the block reads that
' group's paint charge, doubles it, writes the result into the matching woodgrain staining
' modifier, and then sets the paint modifier to zero. Each write to m_CommonPriceMods is followed
' by an AddPricingHistory call carrying the same key and value. The second method calls
' GeneratePriceMods_PB8_R77018 only when the stain question is shown and not answered "No".
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs seven independent blocks in a fixed order, one per part group: general paint, interior
    ''' capping, exterior capping, screen, slab/glass moulding/sweep, kick panel and post. Each
    ''' block reads a different paint key, so the order does not change the results, and any number
    ''' of blocks can fire for the same window. Only winProps is read here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R72835(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        ' Holds a copy of PriceMod, assigned just before each AddPricingHistory call, so the two
        ' arguments passed to it are always equal here.
        Dim ps As Single
        Dim PriceMod As Single

        ' True when any of three routes applies: the whole unit is painted one color, or the
        ' interior is painted one color, or the exterior is painted one color. In each route the
        ' chosen color must start with "ST-" (case-insensitive, so "st-" also matches), and both
        ' the answer's question and its color question must be visible. IsNullOrEmpty comes before
        ' StartsWith, and AndAlso short-circuits, so a missing color answer fails the test instead
        ' of throwing.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) Then

            ' The paint charge is read before the same key is set to 0 further down. This way the
            ' doubled amount reflects the charge as it stood when the method was entered. CSng
            ' narrows whatever GetPriceModValue returns to Single.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint Charge"))
            '****************Modified for issue 72835 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72835 ends here********************
            ps = PriceMod
            ' The staining modifier is overwritten with twice the paint charge. For example, a
            ' "Paint Charge" of 40 gives "Woodgrain Staining Charges" = 80.
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining Charges", PriceMod)
            ' Records the staining value with the "=" marker, alongside the other values passed,
            ' so the history matches the modifier just set.
            AddPricingHistory("Woodgrain Staining Charges", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72898, ps, False)

            ' Once its amount has been carried into staining, the paint charge is cleared, so the
            ' same work is not priced as both paint and stain.
            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint Charge", PriceMod)
            AddPricingHistory("Paint Charge", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72900, ps, False)

            PriceMod = 0
            ps = PriceMod
            ' The installation-moulding paint charge is also zeroed in this block, but no staining
            ' counterpart is written for it here.
            m_CommonPriceMods.SetPriceModValue("Paint - Installation Moulding", PriceMod)
            AddPricingHistory("Paint - Installation Moulding", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 75975, ps, False)
        End If

        ' Covers interior capping. It fires for the whole-unit paint route or the interior
        ' one-color route, or when the interior is painted in different colors and the interior
        ' frame color starts with "ST-" and is visible. Exterior answers play no part in this
        ' block.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV87_ColorFinish_InteriorFramePaintColorsAnswer) AndAlso winProps.QV87_ColorFinish_InteriorFramePaintColorsAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q87_ColorFinish_InteriorFramePaintColors)) Then

            ' As in the first block, the value is read before this same key is zeroed below. A
            ' capping paint charge of 15 becomes a staining charge of 30.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Interior Capping"))
            '****************Modified for issue 72890 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72890 ends here********************
            ps = PriceMod
            ' Written before the paint key is reset, so the staining entry carries the doubled
            ' amount rather than zero.
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Interior Capping", PriceMod)
            AddPricingHistory("Woodgrain Staining - Interior Capping", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72890, ps, False)

            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", PriceMod)
            AddPricingHistory("Paint - Interior Capping", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72891, ps, False)
        End If

        ' Mirrors the interior capping test for the exterior. It fires for the whole-unit paint
        ' route, the exterior one-color route, or exterior different colors with an "ST-" exterior
        ' frame color that is visible.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer) AndAlso winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q74_ColorFinish_ExteriorFramePaintColors)) Then

            ' Reads the exterior capping paint charge before it is cleared below; the doubled
            ' value becomes the exterior capping staining charge.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Exterior Capping"))
            '****************Modified for issue 72884 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72884 ends here********************
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Exterior Capping", PriceMod)
            AddPricingHistory("Woodgrain Staining - Exterior Capping", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72884, ps, False)

            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", PriceMod)
            AddPricingHistory("Paint - Exterior Capping", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72885, ps, False)
        End If

        ' Screen test: the whole-unit paint route, the exterior one-color route, or exterior
        ' different colors where the visible screen color starts with "ST-". Interior answers are
        ' not checked here.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV68_ColorFinish_ScreenColorAnswer) AndAlso winProps.QV68_ColorFinish_ScreenColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q68_ColorFinish_ScreenColor)) Then

            ' This key has a trailing space. The read here and the reset further down use
            ' identical text, so both refer to the same modifier entry.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Screen "))
            '****************Modified for issue 72887 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72887 ends here********************
            ps = PriceMod
            ' The staining key has no trailing space, unlike the paint key it is derived from.
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Screen", PriceMod)
            AddPricingHistory("Woodgrain Staining - Screen", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72887, ps, False)

            PriceMod = 0
            ps = PriceMod
            ' Clears the screen paint charge using the same trailing-space key as the read above.
            m_CommonPriceMods.SetPriceModValue("Paint - Screen ", PriceMod)
            AddPricingHistory("Paint - Screen ", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72888, ps, False)
        End If

        ' Slab, glass moulding and sweep test, with five routes: whole-unit paint, exterior one
        ' color, exterior different colors with an "ST-" exterior slab color, interior one color,
        ' or interior different colors with an "ST-" interior slab color. Either side alone is
        ' enough to trigger the block.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer) AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV76_ColorFinish_InteriorSlabColorAnswer) AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor)) Then

            ' Read before the reset below. A value of 25 here yields 50 for "Woodgrain Staining -
            ' Slab, Glass Moulding, Sweep".
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep"))
            '****************Modified for issue 72881 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72881 ends here********************
            ps = PriceMod
            ' The staining key text differs from the paint key text ("Sweep" versus "and Sweep").
            ' Each is used consistently for its own entry.
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Slab, Glass Moulding, Sweep", PriceMod)
            AddPricingHistory("Woodgrain Staining - Slab, Glass Moulding, Sweep", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72881, ps, False)

            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", PriceMod)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72882, ps, False)
        End If

        ' Kick panel test, built like the slab test but with the exterior and interior kick panel
        ' color answers as the different-colors routes.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV153_ColorFinish_ExteriorKickPanelColorAnswer) AndAlso winProps.QV153_ColorFinish_ExteriorKickPanelColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q153_ColorFinish_ExteriorKickPanelColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV154_ColorFinish_InteriorKickPanelColorAnswer) AndAlso winProps.QV154_ColorFinish_InteriorKickPanelColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q154_ColorFinish_InteriorKickPanelColor)) Then

            ' The kick panel paint charge is read first, then doubled into the staining entry,
            ' before being zeroed.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Kick Panel"))
            '****************Modified for issue 72895 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72895 ends here********************
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Kick Panel", PriceMod)
            AddPricingHistory("Woodgrain Staining - Kick Panel", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72895, ps, False)

            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", PriceMod)
            AddPricingHistory("Paint - Kick Panel", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72896, ps, False)
        End If

        ' Post test, built the same way with the exterior and interior post color answers.
        ' Whole-unit and one-color routes trigger it regardless of the post answers.
        If (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV85_ColorFinish_ExteriorPostColorAnswer) AndAlso winProps.QV85_ColorFinish_ExteriorPostColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q85_ColorFinish_ExteriorPostColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV86_ColorFinish_InteriorPostColorAnswer) AndAlso winProps.QV86_ColorFinish_InteriorPostColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q86_ColorFinish_InteriorPostColor)) Then

            ' The post paint charge is read before the zeroing below; a value of 12 leads to a
            ' post staining charge of 24.
            PriceMod = CSng(m_CommonPriceMods.GetPriceModValue("Paint - Post"))
            '****************Modified for issue 72841 starts here******************
            PriceMod = PriceMod * 2
            '****************Modified for issue 72841 ends here********************
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Post", PriceMod)
            AddPricingHistory("Woodgrain Staining - Post", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72841, ps, False)

            ' Clears the post paint charge last, after the staining entry and its history record
            ' are written, so the staining entry still carries the doubled amount.
            PriceMod = 0
            ps = PriceMod
            m_CommonPriceMods.SetPriceModValue("Paint - Post", PriceMod)
            AddPricingHistory("Paint - Post", PriceMod, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72879, ps, False)
        End If

    End Sub

    ''' <summary>
    ''' Gate for the stain pricing done in GeneratePriceMods_PB8_R77018; all four property sets are
    ''' passed through to it unchanged.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R77017(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        ' Any answer other than exactly "No" passes the first test, including an empty answer. In
        ' VB, a Nothing string compares as empty, so it is not equal to "No" either. The stain
        ' question must also be visible.
        If winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain) Then
            If winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain) Then
                ' Reached only when both tests above pass, so GeneratePriceMods_PB8_R77018 runs
                ' only for windows whose stain question is shown and not declined.
                GeneratePriceMods_PB8_R77018(wrapProps, wsProps, winProps, gaProps)
            End If
        End If
    End Sub

End Class
