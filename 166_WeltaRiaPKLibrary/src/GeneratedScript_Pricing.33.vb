' Moves paint charges onto woodgrain staining charges whenever a visible color-finish answer holds
' a color code beginning with "ST-". One method reads the window's answers from winProps and works
' through eight trim groups in turn: whole unit, interior capping, exterior capping, kick panel,
' post, screen, slab/glass moulding/sweep, and brickmould. For each group it sets the staining
' price mod to twice the matching paint price mod, then sets that paint price mod to 0. All values
' are read and written through the shared m_CommonPriceMods, and every write is logged with
' AddPricingHistory. Within a group the paint value must be read before it is zeroed, or the
' staining charge would come out as 0.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

#Region " Generated Script Code - Do Not Modify! "


  ''' <summary>
  ''' Each If block stands alone and touches its own pair of price-mod keys, so the blocks could run
  ''' in any order, except the screen and brickmould pairs. In those two, the staining block has to
  ''' run before the block that zeroes the paint key. Because the paint keys are zeroed here,
  ''' running this method a second time over the same price mods would read 0 and overwrite each
  ''' staining charge with 0.
  ''' </summary>
  <WeltaRia.JitInPKCachingAttribute()> _
   Private Sub GeneratePriceMods_PB1_R72847(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1)
    ' Working price value for the current step, held as Single, so doubled results keep Single
    ' precision.
    Dim fl_ As Single
    ' Copy of fl_ taken just before each write and handed to AddPricingHistory alongside fl_, so
    ' the logged pair always matches the value set.
    Dim fc_ As Single

    ' AndAlso binds tighter than OrElse, so this reads as three alternatives. The first is the
    ' whole unit painted the same inside and out with an "ST-" paint color. The second is the
    ' exterior painted all one "ST-" color, and the third is the interior painted all one "ST-"
    ' color. In each alternative the question must be visible and the answer non-empty before
    ' StartsWith runs, so a Nothing answer never reaches StartsWith. The prefix test ignores case
    ' under the invariant culture, so "st-" also matches.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse ( _
     winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty( _
     winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
     IsVisible(winProps.Q114_ColorFinish_InteriorColor)))) Then

      ' Read the current paint charge before anything below resets it; this value is the only
      ' source for the staining charge.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint Charge")
      ' Staining is priced at double the paint charge: a paint charge of 37.5 gives 75. A paint
      ' charge of 0 gives a staining charge of 0.
      fl_ = 2 * fl_
      fc_ = fl_
      ' Overwrites the staining price mod rather than adding to it, so any earlier staining value
      ' under this key is replaced.
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining Charges", fl_)
      ' Logs the staining value just set. The "=" argument and the numeric argument differ from
      ' call to call and are passed through unchanged.
      AddPricingHistory("Woodgrain Staining Charges", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72865, fc_, False)

      ' The paint charge is cleared only after its value has been carried into staining above, so
      ' the unit is not charged for both paint and staining.
      fl_ = 0
      fc_ = fl_
      ' Writes 0 back under the same key read above, and the following history call records the
      ' reset.
      m_CommonPriceMods.SetPriceModValue("Paint Charge", fl_)
      AddPricingHistory("Paint Charge", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72866, fc_, False)
    End If

    ' Interior capping qualifies if any of three alternatives holds: the whole unit uses one "ST-"
    ' paint color, or the interior is all one "ST-" color, or the interior uses different colors
    ' and the visible interior frame color is "ST-". Exterior answers play no part here.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = _
     "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
     winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q114_ColorFinish_InteriorColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = _
     "Interior painted different colors" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV123_ColorFinish_InteriorFramePaintColorsAnswer) AndAlso _
     winProps.QV123_ColorFinish_InteriorFramePaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
     IsVisible(winProps.Q123_ColorFinish_InteriorFramePaintColors)))) Then

      ' Reads the interior capping paint charge while it still holds its value. For example, 20
      ' read here becomes a staining charge of 40.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Interior Capping")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Interior Capping", fl_)
      AddPricingHistory("Woodgrain Staining - Interior Capping", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72856, fc_, False)

      ' Clearing follows the staining write, so the two history entries for this group appear with
      ' staining first, then the paint reset.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", fl_)
      AddPricingHistory("Paint - Interior Capping", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72857, fc_, False)
    End If

    ' Exterior capping mirrors the interior rule. It qualifies on a whole-unit "ST-" color, an
    ' exterior painted all one "ST-" color, or an exterior painted different colors with a visible
    ' "ST-" exterior frame color.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer) AndAlso _
     winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
     IsVisible(winProps.Q115_ColorFinish_ExteriorFramePaintColors)))) Then

      ' Same double-then-clear pattern as the other groups, on the exterior capping keys.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Exterior Capping")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Exterior Capping", fl_)
      AddPricingHistory("Woodgrain Staining - Exterior Capping", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72853, fc_, False)

      ' Resets the exterior capping paint charge once its doubled value sits in the staining key.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", fl_)
      AddPricingHistory("Paint - Exterior Capping", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72854, fc_, False)
    End If

    ' The kick panel is the widest rule, with five alternatives. It qualifies on a whole-unit
    ' "ST-" color, or on either side painted all one "ST-" color. It also qualifies when either
    ' side uses different colors and that side's visible kick panel color is "ST-". So a stained
    ' kick panel on only the interior is enough to move the charge.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV162_ColorFinish_ExteriorKickPanelColorAnswer) AndAlso _
     winProps.QV162_ColorFinish_ExteriorKickPanelColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q162_ColorFinish_ExteriorKickPanelColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = _
     "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
     winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q114_ColorFinish_InteriorColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = _
     "Interior painted different colors" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV163_ColorFinish_InteriorKickPanelColorAnswer) AndAlso _
     winProps.QV163_ColorFinish_InteriorKickPanelColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q163_ColorFinish_InteriorKickPanelColor)))))) Then

      ' Reads the kick panel paint charge; any one qualifying side moves the full charge, not half
      ' of it.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Kick Panel")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Kick Panel", fl_)
      AddPricingHistory("Woodgrain Staining - Kick Panel", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72871, fc_, False)

      ' Clears the kick panel paint charge after the staining write.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", fl_)
      AddPricingHistory("Paint - Kick Panel", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72872, fc_, False)
    End If

    ' Posts use the same five-way pattern as the kick panel, but with the exterior and interior
    ' post color answers for the different-colors cases.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV121_ColorFinish_ExteriorPostColorAnswer) AndAlso _
     winProps.QV121_ColorFinish_ExteriorPostColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q121_ColorFinish_ExteriorPostColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer _
     = "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
     winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q114_ColorFinish_InteriorColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer _
     = "Interior painted different colors" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV122_ColorFinish_InteriorPostColorAnswer) AndAlso _
     winProps.QV122_ColorFinish_InteriorPostColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q122_ColorFinish_InteriorPostColor)))))) Then

      ' Reads the post paint charge before it is reset below; with a value of 12 the staining post
      ' charge becomes 24.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Post")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Post", fl_)
      AddPricingHistory("Woodgrain Staining - Post", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72859, fc_, False)

      ' Clears the post paint charge.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Post", fl_)
      AddPricingHistory("Paint - Post", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72860, fc_, False)
    End If

    ' Screen staining qualifies on a whole-unit "ST-" color, an exterior painted all one "ST-"
    ' color, or an exterior painted different colors with a visible "ST-" brickmould color. No
    ' interior answer is checked.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer) AndAlso _
     winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q112_ColorFinish_BrickmouldPaintColors)))) Then

      ' The key read here ends with a space; the zeroing block below uses exactly the same text.
      ' Both must stay identical to act on the same price mod.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Screen ")
      fl_ = 2 * fl_
      fc_ = fl_
      ' Only the staining charge is set in this block; clearing the screen paint charge happens in
      ' the next block under its own condition.
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Screen", fl_)
      AddPricingHistory("Woodgrain Staining - Screen", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72862, fc_, False)
    End If

    ' The condition matches the one above except for its last alternative. Here a visible "ST-"
    ' brickmould answer is enough on its own, without the exterior "different colors" answer.
    ' Every case that fired the staining block also fires this one. This block can also fire
    ' alone, and then the screen paint charge is cleared while the screen staining key keeps
    ' whatever value it held before this method.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (Not String.IsNullOrEmpty(winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer) AndAlso _
     winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q112_ColorFinish_BrickmouldPaintColors)))) Then

      ' Zeroes the screen paint charge; this must stay after the staining block, which reads the
      ' same key.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Screen ", fl_)
      AddPricingHistory("Paint - Screen ", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72863, fc_, False)
    End If

    ' The slab, glass moulding and sweep group follows the five-way pattern. Its different-colors
    ' cases use the exterior slab standard color and the interior slab color answers.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer) AndAlso _
     winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer _
     = "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
     winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q114_ColorFinish_InteriorColor) OrElse (winProps.QV46_ColorFinish_InteriorPaintColorAnswer _
     = "Interior painted different colors" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV47_ColorFinish_InteriorSlabColorAnswer) AndAlso _
     winProps.QV47_ColorFinish_InteriorSlabColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)))))) Then

      ' Note the paint key says "and Sweep" while the staining key written below says ", Sweep";
      ' each key is used exactly as spelled.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Slab, Glass Moulding, Sweep", fl_)
      AddPricingHistory("Woodgrain Staining - Slab, Glass Moulding, Sweep", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72868, fc_, False)

      ' Clears the slab paint charge after its doubled value has been stored as staining.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", fl_)
      AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72869, fc_, False)
    End If

    ' Brickmould staining uses exactly the same condition as the screen staining block, including
    ' the brickmould color answer.
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted different colors" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer) AndAlso _
     winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q112_ColorFinish_BrickmouldPaintColors)))) Then

      ' Reads the brickmould paint charge while it still holds its value; the clearing comes in
      ' the next block.
      fl_ = m_CommonPriceMods.GetPriceModValue("Paint - Brickmould")
      fl_ = 2 * fl_
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Brickmould", fl_)
      AddPricingHistory("Woodgrain Staining - Brickmould", fl_, - _
      1, - 1, SubUnitTypes.Undefined, - 1, "=", 72846, fc_, False)
    End If

    ' Same widened condition as the screen zeroing block. A visible "ST-" brickmould answer clears
    ' the brickmould paint charge even when the exterior answer is not "Exterior painted different
    ' colors".
    If (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso Not _
     String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", _
     StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q110_ColorFinish_PaintColor) OrElse (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = _
     "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
     winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q113_ColorFinish_ExteriorColor) OrElse (Not String.IsNullOrEmpty(winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer) AndAlso _
     winProps.QV112_ColorFinish_BrickmouldPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q112_ColorFinish_BrickmouldPaintColors)))) Then

      ' The zeroing runs only after the staining block above has read this key, so the doubled
      ' value is captured first.
      fl_ = 0
      fc_ = fl_
      m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", fl_)
      ' Logs the brickmould reset, the last price-mod change this method makes.
      AddPricingHistory("Paint - Brickmould", fl_, - 1, - 1, SubUnitTypes.Undefined, - 1, "=", 72848, fc_, False)
    End If

  End Sub

#End Region

End Class
