' Pricebook 8 pricing rules for a window and its glass subunits, as part of a class built on
' NonCS_Pricing. Each rule method tests answers, visibility flags and type codes on the property
' wrappers passed in. When a test matches, it writes an amount into a PriceModContainer under a
' named price mod, then records the same amount with AddPricingHistory under a numeric rule id.
' Window-level rules write to winPMC and glass-level rules write to subPMC. R74432 and R74433 only
' gate: they check a condition and pass the same arguments on to the next rule method, so R74605
' is reached only if both gates pass.
Imports System
Imports System.Runtime.InteropServices.Marshal


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricebook 8 Rule Methods"

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71000(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every alternative requires iPType 1 and a "Wood" transom frame. The first three need a
        ' "PVC" exterior frame and the last three need "Aluminum Capped Outside". Within each
        ' trio, the paint colour can come from one of three answers: whole-unit paint (QV66 with
        ' QV67), exterior-all-same (QV69 with QV72), or frame paint colours (QV74). Aluminum
        ' alternatives also reject "Unanswered" and any colour starting with "A" in either case.
        ' The IsNullOrEmpty test runs first so StartsWith is never called on Nothing. For example,
        ' Aluminum with QV66 "Yes (Exterior and Interior Same)" and QV67 "a1" does not match. The
        ' PVC QV66 and QV72 alternatives exclude only "White #137". No IsVisible checks appear
        ' here.
        If ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") AndAlso ((winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso Not (winProps.QV67_ColorFinish_PaintColorAnswer = "White #137")))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") AndAlso ((winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso Not (winProps.QV72_ColorFinish_ExteriorColorAnswer = "White #137")))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") AndAlso (Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "White #137") AndAlso Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "Unanswered") AndAlso Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "White #141")))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso ((winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (Not (winProps.QV67_ColorFinish_PaintColorAnswer = "Unanswered") AndAlso Not (Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso Not (winProps.QV67_ColorFinish_PaintColorAnswer = "White #137"))))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso ((winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso Not (winProps.QV72_ColorFinish_ExteriorColorAnswer = "White #137") AndAlso Not (winProps.QV72_ColorFinish_ExteriorColorAnswer = "Unanswered") AndAlso Not (Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso (Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "White #137") AndAlso Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "Unanswered") AndAlso Not (winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer = "White #141") AndAlso Not (Not String.IsNullOrEmpty(winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer) AndAlso winProps.QV74_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            ' Every rule body follows this pattern: start at 0, add a fixed amount, copy it as the
            ' base value, set the price mod, then log. With these constants the base and final
            ' values are always equal, e.g. 0 + 309 = 309 for both.
            dPriceValue = 0

            dPriceValue += 309

            dBaseValue = dPriceValue
            winPMC.SetPriceModValue("Transom Exterior Capping Paint", dPriceValue)
            ' The history row is keyed to the window unit only; the three sub-position arguments
            ' are -1. It carries the "=" operator, the rule id and False.
            AddPricingHistory("Transom Exterior Capping Paint", dPriceValue, iUnit, -1, -1, -1, "=", 71465, dBaseValue, False)
        End If
        ' All three alternatives need a Wood transom, a Wood exterior frame, and a multipurpose
        ' moulding answer that is neither "Unanswered" nor "No Door Stopper". Each moulding test
        ' also requires its question to be visible, so a hidden question fails even when the
        ' stored answer matches. The last condition is then any one of three: exterior painted all
        ' same colour (visible), a stopper colour that is answered, visible and not "White #141",
        ' or QV66 "Yes (Exterior and Interior Same)" with no visibility check.
        If ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood") AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor)))))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood") AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso ((winProps.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q88_ColorFinish_ExteriorFrameStopperColor)) AndAlso (winProps.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q88_ColorFinish_ExteriorFrameStopperColor))))))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood") AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso ((winProps.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q24_Frame_PVCMultipurposemoulding)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"))))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            dPriceValue = 0

            dPriceValue += 190

            dBaseValue = dPriceValue
            winPMC.SetPriceModValue("Transom Paint Capping Clip", dPriceValue)
            AddPricingHistory("Transom Paint Capping Clip", dPriceValue, iUnit, -1, -1, -1, "=", 71466, dBaseValue, False)
        End If
        ' Requires a visible "Welded PVC" transom and paint applied to one side only. Either QV66
        ' is "Exterior" with exterior painted all same colour, or QV66 is "Interior" with interior
        ' painted all same colour, and each question must be visible. Because QV66 must be
        ' "Exterior" or "Interior" here, this block and the next can never both match.
        If ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q147_Frame_TransomFrameMaterial))) AndAlso ((winProps.QV66_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor)))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q147_Frame_TransomFrameMaterial))) AndAlso ((winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)) AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            dPriceValue = 0

            dPriceValue += 627

            dBaseValue = dPriceValue
            winPMC.SetPriceModValue("Transom Paint Charge", dPriceValue)
            AddPricingHistory("Transom Paint Charge", dPriceValue, iUnit, -1, -1, -1, "=", 71467, dBaseValue, False)
        End If
        ' Both-sides painting on a visible Welded PVC transom is charged 1053. This applies
        ' whether the two sides share a colour or not, and the QV66 question must be visible.
        If ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q147_Frame_TransomFrameMaterial))) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q147_Frame_TransomFrameMaterial))) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            dPriceValue = 0

            dPriceValue += 1053

            dBaseValue = dPriceValue
            ' Uses the same price mod name as the one-sided charge above, but under its own rule
            ' id 71468, so the history shows which branch priced it.
            winPMC.SetPriceModValue("Transom Paint Charge", dPriceValue)
            AddPricingHistory("Transom Paint Charge", dPriceValue, iUnit, -1, -1, -1, "=", 71468, dBaseValue, False)
        End If
        ' A Wood transom with "PVC Capped Inside" interior framing is charged when any one of
        ' three conditions holds. These are whole-unit same-colour painting, interior painted all
        ' same colour, or an interior frame paint colour that is visible, answered and not "White
        ' #141". Only the third alternative checks visibility.
        If ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"))) OrElse ((winProps.iPType = 1 AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso ((winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso ((winProps.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q87_ColorFinish_InteriorFramePaintColors)) AndAlso (winProps.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "White #141" AndAlso IsVisible(winProps.Q87_ColorFinish_InteriorFramePaintColors))))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            dPriceValue = 0

            dPriceValue += 361

            dBaseValue = dPriceValue
            winPMC.SetPriceModValue("Transom Interior Capping Paint", dPriceValue)
            AddPricingHistory("Transom Interior Capping Paint", dPriceValue, iUnit, -1, -1, -1, "=", 71469, dBaseValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R70989(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer, ByVal subPMC As PriceModContainer, ByVal subunitProps As GeneratedScript_Pricing.GlassInfo_PB8, ByVal iSubUnit As Integer)
        ' Applies to glass subunits of product type 1 whose grille application index is neither 0
        ' nor 10 and whose grille pattern index is 10 or 11. The next rule requires iGPI to be
        ' other than 1, 10 and 11, so the two rules never both fire for one subunit.
        If ((subunitProps.iPType = 1 AndAlso Not (gaProps.iGAI = 10)) AndAlso (Not (gaProps.iGAI = 0) AndAlso subunitProps.iGPI = 10)) OrElse ((subunitProps.iPType = 1 AndAlso Not (gaProps.iGAI = 10)) AndAlso (Not (gaProps.iGAI = 0) AndAlso subunitProps.iGPI = 11)) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            ' The amount is not a constant here. It comes from the custom pricing routine named
            ' "GetStandardGlassGrillePrice", which receives the subunit's container and this
            ' instance's price book id.
            dPriceValue = CustomValue("GetStandardGlassGrillePrice", New CustomPricingValueParam(subPMC, Me.m_iPriceBookID))

            dBaseValue = dPriceValue
            subPMC.SetPriceModValue("Grille Price", dPriceValue)
            ' Unlike the window rules, this history row carries the subunit index and 1 in the
            ' sub-position arguments, tying the entry to a specific piece of glass.
            AddPricingHistory("Grille Price", dPriceValue, iUnit, iSubUnit, 1, -1, "=", 71470, dBaseValue, False)
        End If
        ' Matches a type-1 subunit whose shape code is not 1 and whose grille application index is
        ' set to something other than 0 or 10. Its grille pattern index must be outside 1, 10 and
        ' 11. For example, iShape 2, iGAI 3 and iGPI 5 match; iGPI 10 falls to the rule above
        ' instead.
        If ((subunitProps.iPType = 1 AndAlso (subunitProps.iShape <> 1 AndAlso (gaProps.iGAI <> 10 AndAlso Not (gaProps.iGAI = 0)))) AndAlso Not (subunitProps.iGPI = 10)) AndAlso ((Not (subunitProps.iGPI = 11) AndAlso Not (subunitProps.iGPI = 1))) Then
            Dim dBaseValue As System.Single
            Dim dPriceValue As System.Single

            dPriceValue = 0

            ' A fixed 999998 is written as the grille price for this combination.
            dPriceValue += 999998

            dBaseValue = dPriceValue
            subPMC.SetPriceModValue("Grille Price", dPriceValue)
            AddPricingHistory("Grille Price", dPriceValue, iUnit, iSubUnit, 1, -1, "=", 71471, dBaseValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74432(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Compares as Single, with the bound inclusive: a height of 82.625 passes and 82.75 does
        ' not. The height question must also be visible, so a hidden height blocks the chain even
        ' when the value is small enough.
        If winProps.DV1_FrameHeightValue <= 82.625F AndAlso IsVisible(winProps.D1_FrameHeightFree) Then
            Me.GeneratePriceMods_PB8_R74433(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74433(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Forwards only for product type 36 with configuration 0 whose base product type is 31 or
        ' 28. Any other base type stops the chain here.
        If (winProps.iPType = 36 AndAlso (winProps.iBasePType = 31 AndAlso winProps.iPConf = 0)) OrElse (winProps.iPType = 36 AndAlso (winProps.iBasePType = 28 AndAlso winProps.iPConf = 0)) Then
            Me.GeneratePriceMods_PB8_R74605(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

End Class
