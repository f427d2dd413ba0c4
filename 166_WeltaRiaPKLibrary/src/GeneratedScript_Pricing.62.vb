' Prices one window from its configuration answers, under price book 4. Each option rule checks an
' answer and whether its question is visible. It then either calls a deeper rule method or writes
' a named price mod into the container through SetPriceModValue and logs the step with
' AddPricingHistory. The price mods are keyed by name in winPMC, so rules that share a key
' interact: "=" rules replace the stored value, "+" rules add to it and "x" rules scale it, so the
' order of the blocks matters. Dimension-based amounts come from DataAccess.LookupPricingDim,
' keyed on the unit width and the current price book.
Imports WeltaRia.DataAccess
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports WeltaRia.SharedObjectModel

Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  ''' <summary>
  ''' Top-level option rules for one window. The glazing method picks a base-price routine, then
  ''' glass, grille, screen, hardware, trim and jamb options follow. In each condition AndAlso binds
  ''' tighter than OrElse, so every "answer = X AndAlso visible" pair is tested as a unit. For
  ''' example, the first test passes when any one of the three single-glazing answers matches and
  ''' the glazing question is visible.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB4_R59753(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

    ' The three single-pane glazing answers share one base-price routine. It sets "Base Price"
    ' from the frame width and may scale it by 0.6.
    If winProps.QV5_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) Then
      GeneratePriceMods_PB4_R59754(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.QV5_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) Then
      GeneratePriceMods_PB4_R59769(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The three thermo answers share a routine, so adding a new thermo variant only needs another
    ' OrElse pair here.
    If winProps.QV5_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) Then
      GeneratePriceMods_PB4_R59777(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The match is a case-insensitive substring test, so any exterior glass answer containing
    ' "Low-E" qualifies. The IsNullOrEmpty guard stops IndexOf from running on a null answer.
    If Not String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) Then

      ' The V-Groove Low-E/Argon answer also contains "Low-E", but it is priced by the V-Groove
      ' block further down. It is excluded here so it is not charged twice.
      If winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) Then
        Dim dPriceModValue As Single
        Dim dDimValue As Single
        Dim priceDimResult As PricingReturnCodes
        dDimValue = winPMC.ContainingUnit.Width
        ' The amount comes from a width-based table in the current price book. The lookup's return
        ' code goes into priceDimResult.
        dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
        Dim dAdded As Single = dPriceModValue
        ' The exterior panel uses "=", so it starts the "Low E Argon Glass" total fresh. This
        ' block must stay before the interior one, or it would overwrite the interior charge.
        winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
        AddPricingHistory("Low E Argon Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59780, dAdded, False)
      End If
    End If

    If Not String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) Then

      If winProps.QV31_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) Then
        Dim dPriceModValue As Single
        Dim dDimValue As Single
        Dim priceDimResult As PricingReturnCodes
        dDimValue = winPMC.ContainingUnit.Width
        dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
        Dim dAdded As Single = dPriceModValue
        ' The interior panel adds its own table amount to whatever the exterior block stored under
        ' the same key. If both panels are Low-E and the table gives 40 for this width, the mod
        ' ends at 80; dAdded still records 40.
        dPriceModValue += winPMC.GetPriceModValue("Low E Argon Glass")
        winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
        AddPricingHistory("Low E Argon Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 59781, dAdded, False)
      End If
    End If

    ' An exact match on the V-Groove answer. It uses its own table and its own "V-Groove Glass"
    ' key.
    If winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("V-Groove Glass", dPriceModValue)
      AddPricingHistory("V-Groove Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59782, dAdded, False)
    End If

    ' Same add-on pattern as the interior Low-E block: the interior amount is summed onto the
    ' exterior V-Groove value.
    If winProps.QV31_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      dPriceModValue += winPMC.GetPriceModValue("V-Groove Glass")
      winPMC.SetPriceModValue("V-Groove Glass", dPriceModValue)
      AddPricingHistory("V-Groove Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 59783, dAdded, False)
    End If

    ' Bronze and grey share one lookup table but write separate keys. An answer containing both
    ' words would therefore set both "Bronze Glass" and "Grey Glass". An answer mixing a tint with
    ' "Low-E" is charged under both the tint key and the Low-E key.
    If Not String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Bronze Glass", dPriceModValue)
      AddPricingHistory("Bronze Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59784, dAdded, False)
    End If

    ' The interior bronze charge adds onto the exterior "Bronze Glass" value, following the
    ' exterior "=" then interior "+" order.
    If Not String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      dPriceModValue += winPMC.GetPriceModValue("Bronze Glass")
      winPMC.SetPriceModValue("Bronze Glass", dPriceModValue)
      AddPricingHistory("Bronze Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 59785, dAdded, False)
    End If

    If Not String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Grey Glass", dPriceModValue)
      AddPricingHistory("Grey Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59786, dAdded, False)
    End If

    ' The interior grey charge adds onto the exterior "Grey Glass" value in the same way.
    If Not String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      dPriceModValue += winPMC.GetPriceModValue("Grey Glass")
      winPMC.SetPriceModValue("Grey Glass", dPriceModValue)
      AddPricingHistory("Grey Glass", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 59787, dAdded, False)
    End If

    ' Grille pricing runs only when iGAI is none of 0, 6, 7, 8 or 10.
    If gaProps.iGAI <> 10 AndAlso gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7 AndAlso gaProps.iGAI <> 8 Then
      ' The custom condition is evaluated lazily and cached on winProps. The CFNotSet flag is
      ' cleared right after the value is stored, so repeated calls with the same winProps reuse
      ' the cached result instead of calling CustomCondition again.
      If winProps.CFNotSet_IsTypicalGrillePattern Then
        winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
        winProps.CFNotSet_IsTypicalGrillePattern = False
      End If
      If winProps.CF_IsTypicalGrillePattern Then
        GeneratePriceMods_PB4_R59798(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
    End If

    ' This is a case-insensitive substring test for "Two" in the screen answer. Unlike most rules
    ' here, it does not check the question's visibility. It sets a flat 150 under "Screen".
    If Not String.IsNullOrEmpty(winProps.QV34_Screen_ScreenOptionAnswer) AndAlso winProps.QV34_Screen_ScreenOptionAnswer.IndexOf("Two", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      ' A flat amount is built as 0 plus the constant, so dAdded and the stored total are equal
      ' for these "=" rules.
      dPriceModValue += 150
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Screen", dPriceModValue)
      AddPricingHistory("Screen", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59799, dAdded, False)
    End If

    If winProps.QV35_Screen_ScreenMeshAnswer = "Aluminum Mesh" AndAlso IsVisible(winProps.Q35_Screen_ScreenMesh) Then
      GeneratePriceMods_PB4_R59829(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.QV36_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash" AndAlso IsVisible(winProps.Q36_Hardware_ReinforcedMeetingSash) Then
      GeneratePriceMods_PB4_R59805(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The "3 sides" and "4 Sides" rules both write "Interior PVC J Trim" with "=". The answer can
    ' equal only one of them, so at most one applies, each from its own width table.
    If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Interior J 3 sides", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Interior PVC J Trim", dPriceModValue)
      AddPricingHistory("Interior PVC J Trim", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59821, dAdded, False)
    End If

    If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34) Then
      Dim dPriceModValue As Single
      Dim dDimValue As Single
      Dim priceDimResult As PricingReturnCodes
      dDimValue = winPMC.ContainingUnit.Width
      dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Interior J 4 sides", "0", dDimValue, 0.0F, priceDimResult, Me.m_iPriceBookID)
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Interior PVC J Trim", dPriceModValue)
      AddPricingHistory("Interior PVC J Trim", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59822, dAdded, False)
    End If

    ' Both interior jamb extension answers share one routine. The doubled quotes inside each
    ' literal form the inch mark in the answer text.
    If winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) OrElse winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) Then
      GeneratePriceMods_PB4_R59809(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' A custom jamb extension falls in one of two disjoint bands: above 0.75 up to 2, and above 2
    ' up to 12. For example, 2 takes this band, 2.5 takes the next and 0.75 takes neither.
    If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      GeneratePriceMods_PB4_R59817(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The upper band, above 2 up to 12, is for the custom interior jamb extension width.
    If winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      GeneratePriceMods_PB4_R59820(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' A flat 72 is set under "Keylock" when the keyed option is chosen and visible.
    If winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q12_Hardware_KeyedOption) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 72
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Keylock", dPriceModValue)
      AddPricingHistory("Keylock", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59824, dAdded, False)
    End If

  End Sub


  ''' <summary>
  ''' Sets "Base Price" for single-pane glazing from the frame width. The width tiers run from lower
  ''' (exclusive) to upper (inclusive), so exactly one tier matches any width in the range above 0
  ''' up to 138.1875. For example, 70.125 falls in the second tier and prices at 1401, while 70.2
  ''' prices at 1525. A width of 0 or less, above 138.1875, or with the width field hidden sets
  ''' nothing, and "Base Price" keeps whatever it held. The final rule then scales the result for
  ''' narrow jambs with one-sided glazing.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB4_R59754(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

    ' The first tier covers widths above 0 up to 58.25. Its lower bound of 0 keeps an unset or
    ' zero width from being priced.
    If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 58.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 1344
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59752, dAdded, False)
    End If

    If winProps.DV9_FrameWidthValue > 58.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 1401
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59756, dAdded, False)
    End If

    If winProps.DV9_FrameWidthValue > 70.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 1525
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59757, dAdded, False)
    End If

    If winProps.DV9_FrameWidthValue > 83.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 1630
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59758, dAdded, False)
    End If

    If winProps.DV9_FrameWidthValue > 94 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 1906
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59759, dAdded, False)
    End If

    ' The tier boundaries have to line up exactly between neighbours. Changing one upper bound
    ' without the next lower bound would leave a gap or an overlap.
    If winProps.DV9_FrameWidthValue > 102.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 121.875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 2087
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59760, dAdded, False)
    End If

    ' This is the widest tier. Nothing above 138.1875 sets a base price here.
    If winProps.DV9_FrameWidthValue > 121.875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      dPriceModValue += 2573
      Dim dAdded As Single = dPriceModValue
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 59761, dAdded, False)
    End If

    ' A 3 1/2 inch jamb with exterior-only or interior-only single glazing multiplies the tiered
    ' base price by 0.6. For example, 1344 becomes 806.4. This must run after the tier blocks,
    ' because it reads the "Base Price" they just set.
    If winProps.QV22_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q22_Frame_JambWidth) AndAlso winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) OrElse winProps.QV22_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q22_Frame_JambWidth) AndAlso winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) Then
      Dim dPriceModValue As Single
      dPriceModValue = 0
      ' The factor, not an amount, is built in dPriceModValue. dAdded keeps 0.6 for the history
      ' entry before the value is turned into the product.
      dPriceModValue += 0.6
      Dim dAdded As Single = dPriceModValue
      dPriceModValue *= winPMC.GetPriceModValue("Base Price")
      winPMC.SetPriceModValue("Base Price", dPriceModValue)
      ' The "x" operator marks this history entry as a multiplication. The logged value is the
      ' scaled base price, and dAdded holds the factor.
      AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 59778, dAdded, False)
    End If

  End Sub


End Class
