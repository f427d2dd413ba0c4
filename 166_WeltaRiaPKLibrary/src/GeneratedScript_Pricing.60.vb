' Turns the answers recorded for one window unit into price modifications on that unit's
' PriceModContainer. The method runs a fixed series of independent checks, and each check pairs an
' answer value with IsVisible on the matching question. When a check passes, it either hands the
' same five arguments to another GeneratePriceMods method, or looks up an amount from a named
' pricing table using the containing unit's width and m_iPriceBookID. Each amount is stored under
' a named price mod and logged through AddPricingHistory, so the container and the history stay in
' step. Several blocks write the same mod name, so their order decides which value survives or
' what gets added to.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  ''' <summary>
  ''' Every check runs on each call with no early exit, so more than one block can fire for the same
  ''' unit. Blocks logged with "=" overwrite the named mod, and blocks logged with "+" add to it.
  ''' wsProps and gaProps are not read here and are only passed on to the delegated methods.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB4_R56133(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, _
    ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Any of these six exact glazing answers routes pricing to GeneratePriceMods_PB4_R59676.
    ' "Thermo Exterior & Interior" is tested separately below and goes to
    ' GeneratePriceMods_PB4_R59690, so at most one of the two runs.
    If (winProps.QV5_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) _
        OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) _
        OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) _
        OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) _
        OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod) _
        OrElse winProps.QV5_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod)) Then
      GeneratePriceMods_PB4_R59676(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If (winProps.QV5_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod)) Then
      GeneratePriceMods_PB4_R59690(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' AndAlso binds tighter than OrElse, so this reads as (exterior Commercial Brown with interior
    ' White #141) or (exterior White #137 with interior Commercial Brown). Each clause differs
    ' from the next block's condition in the exterior or the interior color, so at most one "Color
    ' Options" block fires.
    If (winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor) _
       AndAlso winProps.QV29_BaseColor_InteriorAluminumBaseColorAnswer = "White #141" AndAlso IsVisible(winProps.Q29_BaseColor_InteriorAluminumBaseColor) _
       OrElse winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor) _
       AndAlso winProps.QV29_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q29_BaseColor_InteriorAluminumBaseColor)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      ' The unit width is passed to the named table along with "0", 0F and m_iPriceBookID, and the
      ' lookup result replaces the width held in dValue.
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Brown and White", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      ' dFromValue keeps the raw lookup amount. In "=" blocks it equals the stored value, but in
      ' the "+" blocks below it differs once the existing amount is added.
      dFromValue = dValue
      winPMC.SetPriceModValue("Color Options", dValue)
      AddPricingHistory("Color Options", dValue, iUnit, -1, -1, _
                            -1, "=", 59705, dFromValue, False)
    End If
    ' Fires only when both the exterior and the interior answers are Commercial Brown. It uses its
    ' own table but writes the same "Color Options" mod.
    If (winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor) _
     AndAlso winProps.QV29_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q29_BaseColor_InteriorAluminumBaseColor) _
     OrElse winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor) _
     AndAlso winProps.QV29_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q29_BaseColor_InteriorAluminumBaseColor)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Commercial Brown", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Color Options", dValue)
      AddPricingHistory("Color Options", dValue, iUnit, -1, -1, _
                            -1, "=", 59706, dFromValue, False)
    End If
    ' IsNullOrEmpty is tested first because IndexOf on a Nothing answer would throw. The plain "="
    ' comparisons elsewhere need no guard, since VB treats Nothing as an empty string there. Any
    ' exterior answer containing "Low-E" in any case counts, except the exact "V-Groove,
    ' Low-E/Argon".
    If (Not (String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType) _
        AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      ' Exterior-panel blocks set the glass mods with "=", which gives the base amount that the
      ' interior-panel blocks below add to.
      winPMC.SetPriceModValue("Low E Argon Glass", dValue)
      AddPricingHistory("Low E Argon Glass", dValue, iUnit, -1, -1, _
                            -1, "=", 59708, dFromValue, False)
    End If
    ' Exact match only. This answer is kept out of the Low-E block above, so it is charged from
    ' the V-Groove table instead of both.
    If (winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("V-Groove Glass", dValue)
      AddPricingHistory("V-Groove Glass", dValue, iUnit, -1, -1, _
                            -1, "=", 59710, dFromValue, False)
    End If
    ' Bronze and Grey are separate substring tests, so an answer containing both words, or one
    ' also containing "Low-E", fires more than one block and sets each matching mod.
    If (Not (String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Bronze Glass", dValue)
      AddPricingHistory("Bronze Glass", dValue, iUnit, -1, -1, _
                            -1, "=", 59712, dFromValue, False)
    End If
    If (Not (String.IsNullOrEmpty(winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV30_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q30_Glass_ExteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      ' Grey reads the same table as Bronze but stores the amount under its own "Grey Glass" name.
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Grey Glass", dValue)
      AddPricingHistory("Grey Glass", dValue, iUnit, -1, -1, _
                            -1, "=", 59713, dFromValue, False)
    End If
    ' The interior-panel tests mirror the exterior ones but must run after them, because they add
    ' to whatever the container holds under the same name.
    If (Not (String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType) _
        AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      ' Example: if the exterior block set "Low E Argon Glass" to 40 and this lookup returns 40,
      ' the mod becomes 80 while dFromValue stays 40. If no exterior block fired on this call, the
      ' sum uses whatever GetPriceModValue returns for that name.
      dValue += winPMC.GetPriceModValue("Low E Argon Glass")
      winPMC.SetPriceModValue("Low E Argon Glass", dValue)
      ' Logged with "+" and the lookup amount in dFromValue, so the history holds both the
      ' increment and the new total.
      AddPricingHistory("Low E Argon Glass", dValue, iUnit, -1, -1, _
                            -1, "+", 59709, dFromValue, False)
    End If
    If (Not (String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      dValue += winPMC.GetPriceModValue("Bronze Glass")
      winPMC.SetPriceModValue("Bronze Glass", dValue)
      AddPricingHistory("Bronze Glass", dValue, iUnit, -1, -1, _
                            -1, "+", 59714, dFromValue, False)
    End If
    ' The exact V-Groove answer is excluded from the interior Low-E block above and is added here
    ' from the V-Groove table instead.
    If (winProps.QV31_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      dValue += winPMC.GetPriceModValue("V-Groove Glass")
      winPMC.SetPriceModValue("V-Groove Glass", dValue)
      AddPricingHistory("V-Groove Glass", dValue, iUnit, -1, -1, _
                            -1, "+", 59711, dFromValue, False)
    End If
    ' Interior Grey adds to "Grey Glass" from the shared Bronze-or-grey table, independently of
    ' the interior Bronze block. An answer naming both colors therefore adds to both mods.
    If (Not (String.IsNullOrEmpty(winProps.QV31_Glass_InteriorPanelGlassTypeAnswer)) _
        AndAlso winProps.QV31_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
        AndAlso IsVisible(winProps.Q31_Glass_InteriorPanelGlassType)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      dValue += winPMC.GetPriceModValue("Grey Glass")
      winPMC.SetPriceModValue("Grey Glass", dValue)
      AddPricingHistory("Grey Glass", dValue, iUnit, -1, -1, _
                            -1, "+", 59715, dFromValue, False)
    End If
    ' iGPI picks one grille table. The values 1, 5 and 2 each overwrite "Grille Price", and any
    ' other value leaves that mod untouched.
    If (winProps.iGPI = 1) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Grille Standard", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Grille Price", dValue)
      AddPricingHistory("Grille Price", dValue, iUnit, -1, -1, _
                            -1, "=", 59717, dFromValue, False)
    End If
    If (winProps.iGPI = 5) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Grille Valencia", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Grille Price", dValue)
      AddPricingHistory("Grille Price", dValue, iUnit, -1, -1, _
                            -1, "=", 59718, dFromValue, False)
    End If
    If (winProps.iGPI = 2) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Grille Border", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Grille Price", dValue)
      AddPricingHistory("Grille Price", dValue, iUnit, -1, -1, _
                            -1, "=", 59719, dFromValue, False)
    End If
    ' AndAlso binds before OrElse, so this is two clauses that share the brickmould test. The
    ' brickmould answer must be empty or lack "brickmould" in any case, and the sill answer must
    ' be the fixed or the "Loose" 1 1/4" extension. Example: a nail-fin answer with the Loose
    ' extension is charged, but "PVC Brickmould, Ext Sill 1 1/4"" is not.
    If ((String.IsNullOrEmpty(winProps.QV21_Frame_BrickmouldorNailFinAnswer) _
        OrElse winProps.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", System.StringComparison.InvariantCultureIgnoreCase) < 0) _
        AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) _
       AndAlso winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" AndAlso IsVisible(winProps.Q20_Frame_AnodizedSillExtension) _
       OrElse (String.IsNullOrEmpty(winProps.QV21_Frame_BrickmouldorNailFinAnswer) _
        OrElse winProps.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", System.StringComparison.InvariantCultureIgnoreCase) < 0) _
        AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) _
       AndAlso winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" AndAlso IsVisible(winProps.Q20_Frame_AnodizedSillExtension)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Clear Anodized Sill Extension", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Sill Extension", dValue)
      AddPricingHistory("Sill Extension", dValue, iUnit, -1, -1, _
                            -1, "=", 59725, dFromValue, False)
    End If
    ' Each doubled quote in these literals is a single inch-mark character in the string. The
    ' three Brickmould blocks test distinct exact answers, so at most one of them writes the mod.
    If (winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) _
    OrElse winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould NF or J", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Brickmould", dValue)
      AddPricingHistory("Brickmould", dValue, iUnit, -1, -1, _
                            -1, "=", 59722, dFromValue, False)
    End If
    If (winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould REG", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Brickmould", dValue)
      AddPricingHistory("Brickmould", dValue, iUnit, -1, -1, _
                            -1, "=", 59723, dFromValue, False)
    End If
    ' The wood-capped brickmould uses its own table but shares the "Brickmould" mod with the two
    ' blocks above.
    If (winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould WOOD CAPPED", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Brickmould", dValue)
      AddPricingHistory("Brickmould", dValue, iUnit, -1, -1, _
                            -1, "=", 59724, dFromValue, False)
    End If
    ' Exterior capping needs "Aluminum Capped Outside" plus an exterior color of either Commercial
    ' Brown or White #137. Any other color adds no capping charge.
    If (winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor) _
       AndAlso winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium Brown", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Exterior Capping", dValue)
      AddPricingHistory("Exterior Capping", dValue, iUnit, -1, -1, _
                            -1, "=", 59726, dFromValue, False)
    End If
    ' Same capping mod as above, priced from the White table. The color tests differ, so only one
    ' capping block can fire.
    If (winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial) _
       AndAlso winProps.QV28_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q28_BaseColor_ExteriorAluminumBaseColor)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium White", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Exterior Capping", dValue)
      AddPricingHistory("Exterior Capping", dValue, iUnit, -1, -1, _
                            -1, "=", 59727, dFromValue, False)
    End If
    ' Either standard jamb width delegates to GeneratePriceMods_PB4_R59736. A "Custom" answer is
    ' priced by width range in the next two blocks.
    If (winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) _
   OrElse winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth)) Then
      GeneratePriceMods_PB4_R59736(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' A custom width in (0.75, 2] goes to GeneratePriceMods_PB4_R59741, and one in (2, 12] goes to
    ' GeneratePriceMods_PB4_R59747. For example, 2.0 lands in the first range and 2.01 in the
    ' second. A width of 0.75 or less, or above 12, matches neither, so no custom jamb pricing
    ' runs.
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75F AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) _
   AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) _
   AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) Then
      GeneratePriceMods_PB4_R59741(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) _
   AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) _
   AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) Then
      GeneratePriceMods_PB4_R59747(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' The exact answers "3 sides" and "4 Sides" choose between two tables, and both overwrite
    ' "Interior PVC J Trim".
    If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 3 Sides", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Interior PVC J Trim", dValue)
      AddPricingHistory("Interior PVC J Trim", dValue, iUnit, -1, -1, _
                            -1, "=", 59748, dFromValue, False)
    End If
    If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = winPMC.ContainingUnit.Width
      Dim eRetType As PricingReturnCodes
      dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 4 Sides", "0", dValue, 0F, eRetType, _
        Me.m_iPriceBookID)
      dFromValue = dValue
      winPMC.SetPriceModValue("Interior PVC J Trim", dValue)
      AddPricingHistory("Interior PVC J Trim", dValue, iUnit, -1, -1, _
                            -1, "=", 59749, dFromValue, False)
    End If
    ' Keylock is the only charge not read from a table. dValue starts at 0 and gains a fixed 120,
    ' so the mod and dFromValue are both 120.
    If (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q12_Hardware_KeyedOption)) Then
      Dim dValue As Single
      Dim dFromValue As Single
      dValue = 0
      dValue += 120
      dFromValue = dValue
      winPMC.SetPriceModValue("Keylock", dValue)
      AddPricingHistory("Keylock", dValue, iUnit, -1, -1, _
                            -1, "=", 59704, dFromValue, False)
    End If
  End Sub

End Class
