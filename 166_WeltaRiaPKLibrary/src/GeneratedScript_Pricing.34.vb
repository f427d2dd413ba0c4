' Sets named price modifiers for a window from its question answers and logs each change. Each
' method tests answer strings together with the IsVisible result for the question each answer
' belongs to. For every rule that holds, it writes a fixed or derived price by name and then
' passes the same name, price and a rule number to AddPricingHistory. Three methods write to the
' winPMC container passed in and log iUnit. The last writes to the m_CommonPriceMods field and
' logs -1 in the unit position. Blocks run top to bottom, often target the same name, and
' unconditional If True blocks set starting values that later satisfied blocks write over, so
' block order decides the final value.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Handles the ST- colour case for glass moulding. When any of seven answer combinations holds,
    ''' it writes twice the current Paint - Glass Moulding value into Woodgrain Staining - Glass
    ''' Moulding, and then sets Paint - Glass Moulding to 0. The two conditions list the same seven
    ''' clauses in a different order, so both blocks fire together or neither does. For example, a
    ''' paint value of 15 ends as a staining value of 30 and a paint value of 0.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R72876(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
                                            ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
                                            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
                                            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)

        ' In every block fltRetVal is copied from fltRulePrice just before logging, so
        ' AddPricingHistory receives the same number twice.
        Dim fltRetVal As Single
        Dim fltRulePrice As Single

        Dim bSatisfied As Boolean = False
        ' There are seven clauses joined by OrElse, and each pairs one or two answer tests with
        ' IsVisible on the matching questions. Every StartsWith("ST-") test follows a
        ' String.IsNullOrEmpty check joined by AndAlso, so StartsWith is never called on Nothing,
        ' and the prefix match ignores case. The plain = comparisons need no such guard, because
        ' Visual Basic treats Nothing as an empty string when comparing strings.
        bSatisfied = (Not String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso _
                winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q110_ColorFinish_PaintColor) AndAlso _
                winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso _
                IsVisible(winProps.Q42_ColorFinish_Paint)) OrElse _
            (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso _
                IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
                winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q113_ColorFinish_ExteriorColor)) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q71_ColorFinish_ExteriorGlassMouldingPaintColors) AndAlso _
                winProps.QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                IsVisible(winProps.Q117_ColorFinish_ExteriorGlassMouldingPainting)) OrElse _
            (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
                winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q114_ColorFinish_InteriorColor) AndAlso _
                winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor)) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q72_ColorFinish_InteriorGlassMouldingPaintColors) AndAlso _
                winProps.QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                IsVisible(winProps.Q119_ColorFinish_InteriorGlassMouldingPainting)) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q72_ColorFinish_InteriorGlassMouldingPaintColors) AndAlso _
                winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
                IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))
        ' This block must stay ahead of the zeroing block below, or it would read the paint
        ' modifier after it had been set to 0 and always produce a staining value of 0.
        If bSatisfied Then
            ' Reads whatever earlier code left under this name in the container. The value is then
            ' doubled, so 12.5 becomes 25.
            fltRulePrice = winPMC.GetPriceModValue("Paint - Glass Moulding")
            fltRulePrice *= 2
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Woodgrain Staining - Glass Moulding", fltRulePrice)
            ' The entry records the target name, the doubled price, the unit, three -1 values, the
            ' "=" operator and rule number 72874.
            AddPricingHistory("Woodgrain Staining - Glass Moulding", fltRulePrice, iUnit, -1, -1, -1, "=", 72874, fltRetVal, False)
        End If
        ' This condition is logically the same as the one above, with the clauses reordered. It is
        ' true exactly when the staining block fired.
        bSatisfied = (winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso _
                IsVisible(winProps.Q42_ColorFinish_Paint) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) AndAlso _
                winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q110_ColorFinish_PaintColor)) OrElse _
            (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso _
                IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) AndAlso _
                winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q113_ColorFinish_ExteriorColor)) OrElse _
            (winProps.QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                IsVisible(winProps.Q117_ColorFinish_ExteriorGlassMouldingPainting) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)) OrElse _
            (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)) OrElse _
            (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV114_ColorFinish_InteriorColorAnswer) AndAlso _
                winProps.QV114_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q114_ColorFinish_InteriorColor)) OrElse _
            (winProps.QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                IsVisible(winProps.Q119_ColorFinish_InteriorGlassMouldingPainting) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q72_ColorFinish_InteriorGlassMouldingPaintColors)) OrElse _
            (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
                IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                IsVisible(winProps.Q72_ColorFinish_InteriorGlassMouldingPaintColors))
        ' Runs only after the staining modifier has already taken its value from the paint
        ' modifier.
        If bSatisfied Then
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Paint - Glass Moulding", fltRulePrice)
            AddPricingHistory("Paint - Glass Moulding", fltRulePrice, iUnit, -1, -1, -1, "=", 72875, fltRetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets Base Price, Base Jamb Depth, Lite Price and Cut Out No Glass for one unit. Base Price
    ''' starts at 189, and at most one later block replaces it, because those blocks test different
    ''' single values of the same answers. The replacements are: Bore No Glass gives 205; Standard
    ''' Complete Line with Low E/Argon Vent gives 312; with the mini-blinds option, 392; with Double
    ''' Sealed Unit, 260 or 276 depending on gaProps.iGAI.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R76131(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
                                            ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
                                            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
                                            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)

        Dim fltRetVal As Single
        Dim fltRulePrice As Single

        Dim bSatisfied As Boolean = False
        ' This is the unconditional default. If no later block matches, for instance Standard
        ' Complete Line with Double Sealed Unit and iGAI = 2, Base Price stays at 189.
        If True Then
            fltRulePrice = 0
            fltRulePrice += 189
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            ' The history gets one entry for each block that fires, in execution order, so a
            ' matched option shows up as a 76130 entry followed by its own rule number.
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76130, fltRetVal, False)
        End If
        ' A single answer can equal only one literal, so this test and the Standard Complete Line
        ' tests below never hold together.
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 205
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76132, fltRetVal, False)
        End If
        ' Both the glass family and the glazing method must match and be visible. An answer that
        ' is set but has its question not visible falls back to the earlier value.
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 312
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76133, fltRetVal, False)
        End If
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)
        ' The mini-blinds option gives the highest Base Price in this method, 392.
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 392
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76134, fltRetVal, False)
        End If
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod) AndAlso _
                gaProps.iGAI = 0
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 260
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76135, fltRetVal, False)
        End If
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod) AndAlso _
                gaProps.iGAI = 1
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 276
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76136, fltRetVal, False)
        End If
        ' Base Jamb Depth defaults to 0 and changes only for the standard jamb width answer below.
        If True Then
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Jamb Depth", fltRulePrice)
            AddPricingHistory("Base Jamb Depth", fltRulePrice, iUnit, -1, -1, -1, "=", 76138, fltRetVal, False)
        End If
        ' The doubled quote inside the literal is a single quote character, so the answer must
        ' read 6 5/8" followed by a space and the parenthesised text.
        bSatisfied = winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso _
                IsVisible(winProps.Q17_Frame_JambWidth)
        ' Any other jamb width, or a hidden jamb width question, leaves Base Jamb Depth at the 0
        ' set above.
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 47
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Jamb Depth", fltRulePrice)
            AddPricingHistory("Base Jamb Depth", fltRulePrice, iUnit, -1, -1, -1, "=", 76137, fltRetVal, False)
        End If
        ' Lite Price and Cut Out No Glass are always 0 after this method, because no condition
        ' here writes them again.
        If True Then
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Lite Price", fltRulePrice)
            AddPricingHistory("Lite Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76139, fltRetVal, False)
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Cut Out No Glass", fltRulePrice)
            AddPricingHistory("Cut Out No Glass", fltRulePrice, iUnit, -1, -1, -1, "=", 76232, fltRetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as R76131 with different figures. Base Jamb Depth and Lite Price
    ''' default to 0 and Base Price to 262. Low E/Argon Vent then gives 370 and Double Sealed Unit
    ''' gives 326, with no gaProps test. The mini-blinds and Bore No Glass answers leave Base Price
    ''' at 262.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R76193(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
                                            ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
                                            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
                                            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)

        Dim fltRetVal As Single
        Dim fltRulePrice As Single

        Dim bSatisfied As Boolean = False
        ' All three defaults are written before any condition is tested, so every satisfied block
        ' below overwrites a known starting value.
        If True Then
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Jamb Depth", fltRulePrice)
            AddPricingHistory("Base Jamb Depth", fltRulePrice, iUnit, -1, -1, -1, "=", 76204, fltRetVal, False)
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Lite Price", fltRulePrice)
            AddPricingHistory("Lite Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76201, fltRetVal, False)
            fltRulePrice = 0
            fltRulePrice += 262
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76194, fltRetVal, False)
        End If
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 370
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76195, fltRetVal, False)
        End If
        ' Unlike R76131, this Double Sealed Unit block ignores gaProps.iGAI, so every grille value
        ' gives 326.
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 326
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Price", fltRulePrice)
            AddPricingHistory("Base Price", fltRulePrice, iUnit, -1, -1, -1, "=", 76192, fltRetVal, False)
        End If
        ' Cut Out No Glass has no default in this method. For any other glass family it keeps
        ' whatever value the container already held, and Bore No Glass sets it to 6.
        bSatisfied = winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" AndAlso _
                IsVisible(winProps.Q49_DoorPanel_DoorGlassFamily)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 6
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Cut Out No Glass", fltRulePrice)
            AddPricingHistory("Cut Out No Glass", fltRulePrice, iUnit, -1, -1, -1, "=", 76196, fltRetVal, False)
        End If
        ' This is the same standard-width literal as in R76131, but the figure is 35 rather than
        ' 47. Any other width keeps the 0 written at the top of this method.
        bSatisfied = winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso _
                IsVisible(winProps.Q17_Frame_JambWidth)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 35
            fltRetVal = fltRulePrice
            winPMC.SetPriceModValue("Base Jamb Depth", fltRulePrice)
            AddPricingHistory("Base Jamb Depth", fltRulePrice, iUnit, -1, -1, -1, "=", 76198, fltRetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Takes no container or unit. It writes frame options into the m_CommonPriceMods field and
    ''' logs -1 where the other methods log iUnit. Sill Type Price is always 0. PVC Exterior Capping
    ''' and Brickmould or Nail Fin Price are written only when their conditions hold, so otherwise
    ''' they keep the field's earlier values.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R76202(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
                                            ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
                                            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
                                            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1)

        Dim fltRetVal As Single
        Dim fltRulePrice As Single

        Dim bSatisfied As Boolean = False
        ' Sill Type Price is written unconditionally, and nothing later in this method changes it.
        If True Then
            fltRulePrice = 0
            fltRetVal = fltRulePrice
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fltRulePrice)
            AddPricingHistory("Sill Type Price", fltRulePrice, -1, -1, -1, -1, "=", 76203, fltRetVal, False)
        End If
        ' Only the exact answer PVC, on a visible question, qualifies for the 26 capping price.
        ' Other materials do not reset this modifier to 0.
        bSatisfied = winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso _
                IsVisible(winProps.Q25_Frame_ExteriorFrameMaterial)
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 26
            fltRetVal = fltRulePrice
            m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", fltRulePrice)
            AddPricingHistory("PVC Exterior Capping", fltRulePrice, -1, -1, -1, -1, "=", 76197, fltRetVal, False)
        End If
        ' Any of five exact PVC brickmould answers gives 85. One answer can match only one string,
        ' and none of these five equals the two wood answers below, so at most one of the 85 and
        ' 70 blocks runs.
        bSatisfied = (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) OrElse _
            (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) OrElse _
            (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) OrElse _
            (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) OrElse _
            (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin))
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 85
            fltRetVal = fltRulePrice
            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltRulePrice)
            AddPricingHistory("Brickmould or Nail Fin Price", fltRulePrice, -1, -1, -1, -1, "=", 76199, fltRetVal, False)
        End If
        ' Either wood answer, "Wood Brickmould, 1 1/2"" or "2" Wood Brickmould", gives 70. Answers
        ' matching neither list leave Brickmould or Nail Fin Price untouched.
        bSatisfied = (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, 1 1/2""" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) OrElse _
            (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "2"" Wood Brickmould" AndAlso _
                IsVisible(winProps.Q20_Frame_BrickmouldorNailFin))
        If bSatisfied Then
            fltRulePrice = 0
            fltRulePrice += 70
            fltRetVal = fltRulePrice
            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltRulePrice)
            AddPricingHistory("Brickmould or Nail Fin Price", fltRulePrice, -1, -1, -1, -1, "=", 76200, fltRetVal, False)
        End If
    End Sub

End Class
