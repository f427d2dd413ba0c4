Imports System.Math
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "Pricing Modification Functions for Price Book 7"

    'Begin Pricing Case #63641
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62916(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Doubles a fixed list of lock and hardware price mods in place. Each block reads the
        ' current value, multiplies it by 2 and writes it back, so every call doubles again: a
        ' Keylock of 45 becomes 90 on the first call and 180 on a second.
        Dim fLookupResult As Single
        Dim fOrigValue As Single
        ' Only Keylock is skipped for these two series; every lock item in the next block is
        ' doubled for every series.
        If (Not winProps.iSeriesID = ProductSeries.Central_Sill_Single_Sash AndAlso Not winProps.iSeriesID = ProductSeries.Bow_Single_Sash) Then

            fLookupResult = 0
            fLookupResult += 2
            ' fOrigValue holds the factor 2, not the old price, so the history line with operator
            ' "x" records the multiplier beside the new value.
            fOrigValue = fLookupResult
            ' If the container holds 0 for this mod, the result stays 0.
            fLookupResult *= winPMC.GetPriceModValue("Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63641, fOrigValue, False)
        End If
        ' The condition is constant, so these blocks run on every call whatever the series.
        If (True) Then
            'Begin Pricing Case #63642
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("D No Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("D No Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("D No Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63642, fOrigValue, False)
            'End Pricing Case #63642

            'Begin Pricing Case #63643
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("D With Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("D With Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("D With Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63643, fOrigValue, False)
            'End Pricing Case #63643

            'Begin Pricing Case #63644
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Keyed Alike Price")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Keyed Alike Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Keyed Alike Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63644, fOrigValue, False)
            'End Pricing Case #63644

            'Begin Pricing Case #63645
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Mortise 2 Pt")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Mortise 2 Pt", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Mortise 2 Pt", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63645, fOrigValue, False)
            'End Pricing Case #63645

            'Begin Pricing Case #63646
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Mortise No Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Mortise No Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Mortise No Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63646, fOrigValue, False)
            'End Pricing Case #63646

            'Begin Pricing Case #63647
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Mortise With Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Mortise With Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Mortise With Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 63647, fOrigValue, False)
            'End Pricing Case #63647

            'Begin Pricing Case #82012
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Contemporary Mortise No Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Contemporary Mortise No Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Contemporary Mortise No Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82012, fOrigValue, False)
            'End Pricing Case #82012

            'Begin Pricing Case #82013
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Contemporary Mortise With Keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Contemporary Mortise With Keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Contemporary Mortise With Keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82013, fOrigValue, False)
            'End Pricing Case #82013

            'Begin Pricing Case #82014
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Metallic Mortise No keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Metallic Mortise No keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Metallic Mortise No keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82014, fOrigValue, False)
            'End Pricing Case #82014

            'Begin Pricing Case #82015
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Metallic Mortise With keylock")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Metallic Mortise With keylock", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Metallic Mortise With keylock", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82015, fOrigValue, False)
            'End Pricing Case #82015

            'Begin Pricing Case #82017
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Contemporary Metallic Mortise NK")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Contemporary Metallic Mortise NK", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Contemporary Metallic Mortise NK", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82017, fOrigValue, False)
            'End Pricing Case #82017

            'Begin Pricing Case #82018
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Contemporary Metallic Mortise WK")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Contemporary Metallic Mortise WK", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Contemporary Metallic Mortise WK", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 82018, fOrigValue, False)
            'End Pricing Case #82018
        End If
    End Sub
    'End Pricing Case #63641

    'Begin Pricing Case #63642
    'End Pricing Case #63642

    'Begin Pricing Case #63643
    'End Pricing Case #63643

    'Begin Pricing Case #63644
    'End Pricing Case #63644

    'Begin Pricing Case #63645
    'End Pricing Case #63645

    'Begin Pricing Case #63646
    'End Pricing Case #63646

    'Begin Pricing Case #63647
    'End Pricing Case #63647

    'Begin Pricing Case #82012
    'End Pricing Case #82012

    'Begin Pricing Case #82013
    'End Pricing Case #82013

    'Begin Pricing Case #82014
    'End Pricing Case #82014

    'Begin Pricing Case #82015
    'End Pricing Case #82015

    'Begin Pricing Case #82017
    'End Pricing Case #82017

    'Begin Pricing Case #82018
    'End Pricing Case #82018


    'Begin Pricing Case #63271
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62924(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Sets base, glass, paint and lite price mods for a unit and hands shape rules to their
        ' own routines. Several steps write the same mod with "=", so the last matching step wins
        ' and the order of the steps is part of the pricing.
        Dim fLookupResult As Single
        Dim fOrigValue As Single
        ' Each answer is honoured only together with IsVisible on its question, here and in every
        ' rule below.
        If(winProps.QV63_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(winProps.Q63_UnitType_OperationVenting)) Then

            fLookupResult = 0
            ' "=" replaces Base Price outright rather than adding to it; a shape routine or a door
            ' rule further down may replace it again. fOrigValue equals the result because nothing
            ' is applied after the fixed amount.
            fLookupResult += 999998
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Base Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Base Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 63271, fOrigValue, False)
        End If
        ' These iShape tests compare one value against different shapes, so at most one of these
        ' five calls runs.
        If (winProps.iShape = WindowTypes.Masonry_Straight_Tri) Then
            GeneratePriceMods_PB7_R62927(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Trapezoid) Then
            GeneratePriceMods_PB7_R62928(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Straight_Tri) Then
            GeneratePriceMods_PB7_R62929(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Truncated_Right_Tri) Then
            GeneratePriceMods_PB7_R62930(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Hexagon) Then
            GeneratePriceMods_PB7_R62931(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This routine runs in addition to the shape routine above for the four listed shapes, and
        ' after it, so it can override what that routine set. Hexagon is not in the list.
        If (winProps.iShape = WindowTypes.Truncated_Right_Tri OrElse _
                winProps.iShape = WindowTypes.Straight_Tri OrElse _
                winProps.iShape = WindowTypes.Masonry_Straight_Tri OrElse _
                winProps.iShape = WindowTypes.Trapezoid) Then
            GeneratePriceMods_PB7_R62926(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Begin Pricing Case #63279

        If ((winProps.iPType = ProductTypes.PT_Door AndAlso Not winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) AndAlso (Not winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily))) Then

            ' Reached only for doors whose glass family is visible and is neither "No Glass" nor
            ' "Standard Complete Line". It overwrites any Base Price left by the shape routines.
            fLookupResult = 0
            fLookupResult += 999998
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Base Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Base Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 63279, fOrigValue, False)
        End If
        'End Pricing Case #63279


        'Begin Pricing Case #66562

        If (winProps.iPType = ProductTypes.PT_Door) Then

            ' The custom condition is evaluated at most once per winProps; the CFNotSet flag is
            ' cleared after the first evaluation and later calls reuse the stored result.
            If winProps.CFNotSet_ConfigurationContainsQuadSlider Then
                winProps.CF_ConfigurationContainsQuadSlider = CustomCondition("ConfigurationContainsQuadSlider", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_ConfigurationContainsQuadSlider = False
            End If

            ' A door in a configuration with a quad slider gets the fixed Base Price, replacing
            ' any value set above.
            If (winProps.CF_ConfigurationContainsQuadSlider) Then


                fLookupResult = 0
                fLookupResult += 999998
                fOrigValue = fLookupResult
                'Set the new global value of parameter being calculated
                winPMC.SetPriceModValue("Base Price", fLookupResult)
                'Write the pricing detail to the history if requested
                AddPricingHistory("Base Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 66562, fOrigValue, False)
            End If
        End If
        'End Pricing Case #66562

        'Begin Pricing Case #63280

        If ((winProps.iPType = ProductTypes.PT_Door AndAlso winProps.QV63_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(winProps.Q63_UnitType_OperationVenting)) AndAlso (winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) AndAlso (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) AndAlso (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Clear" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass))) Then

            ' Requires a door with a visible transom answer, standard complete line glass, a
            ' triple sealed unit and clear energetic glass. Only Custom Glass Price is replaced
            ' here; Base Price is left as it is.
            fLookupResult = 0
            fLookupResult += 999998
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Custom Glass Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Custom Glass Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 63280, fOrigValue, False)
        End If

        'End Pricing Case #63280

        'Begin Pricing Case #63281

        If (((winProps.iPType = ProductTypes.PT_Door AndAlso winProps.QV68_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV70_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q70_ColorFinish_ExteriorPaintColor))) OrElse _
            ((winProps.iPType = ProductTypes.PT_Door AndAlso winProps.QV68_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))) Then


            ' The two branches of the condition differ only in the paint side and its matching
            ' color question. Rules 63282 and 73361 test other Paint answers, so at most one of
            ' the three fixed transom paint charges applies to a unit.
            fLookupResult = 0
            fLookupResult += 554
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Transom Paint Charge", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Transom Paint Charge", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 63281, fOrigValue, False)
        End If

        'End Pricing Case #63281

        'Begin Pricing Case #63282

        If ((winProps.iPType = ProductTypes.PT_Door AndAlso winProps.QV68_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint))) Then

            fLookupResult = 0
            fLookupResult += 931
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Transom Paint Charge", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Transom Paint Charge", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 63282, fOrigValue, False)
        End If

        'End Pricing Case #63282

        'Begin Pricing Case #73361
        If((winProps.iPType = ProductTypes.PT_Door AndAlso winProps.QV68_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint))) Then

            fLookupResult = 0
            fLookupResult += 1166
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Transom Paint Charge", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Transom Paint Charge", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 73361, fOrigValue, False)
        End If

        'End Pricing Case #73361


        'Begin Pricing Case #72839

        If ((Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor)) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor)) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor))) Then

            ' Must stay after the three paint charge rules, because it doubles whatever Transom
            ' Paint Charge they left: 931 becomes 1862. It has no door test, so it doubles the
            ' current value for any unit with a visible "ST-" color on a painted side. The prefix
            ' test ignores case, so "st-" also matches. The IsNullOrEmpty checks come first so an
            ' unanswered color question never reaches StartsWith, which would throw on Nothing.
            fLookupResult = 0
            fLookupResult += 2
            fOrigValue = fLookupResult
            fLookupResult *= winPMC.GetPriceModValue("Transom Paint Charge")
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Transom Paint Charge", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Transom Paint Charge", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "x", 72839, fOrigValue, False)
        End If

        'End Pricing Case #72839
        'Begin Pricing Case #66084

        If ((winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Novatech Complete Line Glass" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) OrElse (winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Trimlite Complete Line Glass" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) OrElse (winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Specialty Complete Line Glass" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) OrElse (winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Verre Complete Line Select" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily)) OrElse (winProps.QV69_DoorPanel_DoorGlassFamilyAnswer = "Vitre-Art Complete Line Glass" AndAlso IsVisible(winProps.Q69_DoorPanel_DoorGlassFamily))) Then

            ' Lite price is the custom lookup times 3.36, rounded to a whole amount: a lookup of
            ' 25 gives 84.
            fLookupResult = CustomValue("GetLitePrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            fLookupResult *= 3.36F
            ' Taken before rounding, so the history shows the unrounded product beside the rounded
            ' value that is stored.
            fOrigValue = fLookupResult
            fLookupResult = Round(fLookupResult, 0, RoundingDirections.ToEven)
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Lite Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Lite Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 66084, fOrigValue, False)
        End If
        'End Pricing Case #66084
    End Sub
    'End Pricing Case #63271

    'Begin Pricing Case #63279
    'End Pricing Case #63279

    'Begin Pricing Case #66562
    'End Pricing Case #66562

    'Begin Pricing Case #63280
    'End Pricing Case #63280

    'Begin Pricing Case #63281
    'End Pricing Case #63281

    'Begin Pricing Case #63282
    'End Pricing Case #63282

    'Begin Pricing Case #73361
    'End Pricing Case #73361

    'Begin Pricing Case #63283
    'End Pricing Case #63283

    'Begin Pricing Case #63289
    'End Pricing Case #63289

    'Begin Pricing Case #72839
    'End Pricing Case #72839

    'Begin Pricing Case #63292
    'End Pricing Case #63292

    'Begin Pricing Case #63293
    'End Pricing Case #63293

    'Begin Pricing Case #63296
    'End Pricing Case #63296

    'Begin Pricing Case #63297
    'End Pricing Case #63297

    'Begin Pricing Case #66084
    'End Pricing Case #66084

    'Begin Pricing Case #64279
    'End Pricing Case #64279

    'Begin Pricing Case #63284
    'End Pricing Case #63284

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62927(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Called from R62924 for Masonry_Straight_Tri units. It sets Base Price from a width
        ' lookup in one of two tables chosen by jamb condition, then dispatches glazing rules.
        Dim fLookupResult As Single
        Dim fOrigValue As Single
        Dim eReturnCode As Data.PricingReturnCodes
        'Begin Pricing Case #64108
        If winProps.CFNotSet_isTopliteJamb55925 Then
            ' Cached per winProps like the other custom conditions; the string is the condition
            ' name passed to CustomCondition.
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        If (winProps.CF_isTopliteJamb55925) Then

            ' The unit width is the lookup key. The looked-up amount replaces Base Price,
            ' overriding anything set before this routine ran.
            fLookupResult = winPMC.ContainingUnit.Width
            eReturnCode = Data.PricingReturnCodes.Success
            fLookupResult = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 5-9", "0", fLookupResult, 0, eReturnCode, m_iPriceBookID)
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Base Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Base Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 64108, fOrigValue, False)
        End If
        'End Pricing Case #64108

        'Begin Pricing Case #64109
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        ' If both jamb conditions hold, this second lookup wins because it writes Base Price last.
        If (winProps.CF_isTopliteJamb9261225) Then

            fLookupResult = winPMC.ContainingUnit.Width
            eReturnCode = Data.PricingReturnCodes.Success
            fLookupResult = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 9-12", "0", fLookupResult, 0, eReturnCode, m_iPriceBookID)
            fOrigValue = fLookupResult
            'Set the new global value of parameter being calculated
            winPMC.SetPriceModValue("Base Price", fLookupResult)
            'Write the pricing detail to the history if requested
            AddPricingHistory("Base Price", fLookupResult, iUnit, -1, SubUnitTypes.NA, -1, "=", 64109, fOrigValue, False)
        End If
        'End Pricing Case #64109

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            ' The glazing type branches test one answer against different values, so at most one
            ' of them runs.
            GeneratePriceMods_PB7_R63221(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63222(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63223(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) AndAlso (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass))) Then
            ' The glazing method branches do not depend on the glazing type, so one of them can
            ' run together with a type branch. Double and Triple sealed exclude each other.
            GeneratePriceMods_PB7_R63224(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63225(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63226(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) AndAlso (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod))) Then
            GeneratePriceMods_PB7_R63227(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region
End Class
