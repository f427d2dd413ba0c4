' Computes price modifiers for PB9-family window units from each unit's answers and measurements.
' Each amount is written into the unit's PriceModContainer under a named slot ("Base Price",
' "Grille Price" or "Color Options") and logged through AddPricingHistory. The routines test
' product type, frame width band, the grille value iGAI and base color. Each one either writes a
' fixed amount or hands off to a narrower routine that chooses by jamb depth or grille value. All
' routines take the same five arguments and pass them on unchanged, so winPMC and iUnit are shared
' along each call chain. Every amount is a fixed constant, and where several branches match, the
' calls run in source order.
Imports System
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Sends the base price to one of three jamb-depth routines by product type and width, and sets
    ''' grille and color amounts here, with larger amounts for the wider band. The bands are width
    ''' in (0, 70.375] and (70.375, 104.1875]; above 104.1875 this method sets no grille or color
    ''' amount. For example, width 80 with iGAI 4 and a visible Tan answer sets Grille Price 240 and
    ''' Color Options 1213.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77141(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Each branch reassigns fCalc to its amount and copies it to fPrice for the history entry,
        ' so nothing carries over from one branch to the next.
        Dim fPrice As Single
        Dim fCalc As Single
        ' Only plain PB_9 units up to 70.375 wide take the narrow base-price routine; a zero or
        ' negative width, or a hidden width field, skips it.
        If winProps.iPType = ProductTypes.PB_9 AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77258(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' AndAlso binds tighter than OrElse, so this is three alternatives that differ only in the
        ' panel answer: PB_9_LITE, a visible width in (70.375, 104.1875], and one of three panel
        ' answers matched as exact strings.
        If winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB9_R77259(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Same test as the previous one but with an upper bound of 105.625. A PB_9_LITE unit wider
        ' than 70.375 and up to 104.1875 therefore passes both, and both routines run, this one
        ' second. Between 104.1875 and 105.625, only this one runs.
        If winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = ProductTypes.PB_9_LITE AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB9_R77260(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The grille and color branches check width and answers but not product type, so they
        ' apply to any unit routed here.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 3 Then
            ' Starting from zero makes the amount just the constant, for example 0 + 110 = 110.
            fCalc = 0
            fCalc = fCalc + 110
            fPrice = fCalc
            winPMC.SetPriceModValue("Grille Price", fCalc)
            ' The history entry carries the slot name, the amount (passed twice), the unit index
            ' and a numeric id unique to this branch; -1, SubUnitTypes.NotDefined and "=" are
            ' passed identically in every branch.
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78183, fPrice, False)
        End If
        ' Wide-band iGAI 3 grille amount is 167, against 110 for the narrow band.
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 3 Then
            fCalc = 0
            fCalc = fCalc + 167
            fPrice = fCalc
            ' Narrow and wide branches write the same slot, but the width bands don't overlap, so
            ' at most one of them fires per unit.
            winPMC.SetPriceModValue("Grille Price", fCalc)
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78184, fPrice, False)
        End If
        ' iGAI 3 and 4 exclude each other, so each band sets at most one grille amount; iGAI 4
        ' costs 159 narrow and 240 wide.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 4 Then
            fCalc = 0
            fCalc = fCalc + 159
            fPrice = fCalc
            winPMC.SetPriceModValue("Grille Price", fCalc)
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78185, fPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 4 Then
            fCalc = 0
            fCalc = fCalc + 240
            fPrice = fCalc
            winPMC.SetPriceModValue("Grille Price", fCalc)
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78186, fPrice, False)
        End If
        ' Color amounts require the base-color question to be visible; a hidden question's stored
        ' answer is ignored. Tan costs 809 narrow and 1213 wide.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV22_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 809
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78187, fPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV22_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 1213
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78188, fPrice, False)
        End If
        ' Kaki costs 1073 narrow and 1617 wide; any answer other than Tan or Kaki sets no Color
        ' Options here.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV22_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 1073
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78189, fPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV22_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 1617
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78190, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the base price for narrow PB_9 units by jamb depth: 4716 for 5 1/2 or 5 3/8 inches, and
    ''' 4804 for 6 5/8 or 7 1/4 inches. The comparisons are exact string matches that include the
    ''' inch mark (written as a doubled quote in VB), so any other answer sets no base price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77258(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fCalc As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fCalc = 0
            fCalc = fCalc + 4716
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78179, fPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fCalc = 0
            fCalc = fCalc + 4804
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78180, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Base price for PB_9_LITE units in the wider band: 7622 for the two shallower jamb depths and
    ''' 7730 for the two deeper ones. GeneratePriceMods_PB9_R77260 uses the same amounts and can run
    ''' for the same unit, so the same Base Price may be set twice, each time with its own history
    ''' id (78517/78518 here).
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77259(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fCalc As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fCalc = 0
            fCalc = fCalc + 7622
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78517, fPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fCalc = 0
            fCalc = fCalc + 7730
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78518, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Same amounts as GeneratePriceMods_PB9_R77259, with the two short-depth answers tested in the
    ''' other order; this changes nothing, since either match passes. Only the history ids differ,
    ''' and this routine alone covers PB_9_LITE widths above 104.1875 up to 105.625.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77260(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fCalc As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fCalc = 0
            fCalc = fCalc + 7622
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78181, fPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fCalc = 0
            fCalc = fCalc + 7730
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78182, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets amounts with no width or product-type test. Base Price is 999998 on every call, because
    ''' the first test is the literal True. Grille Price is 55 for iGAI 3 or 80 for iGAI 4.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77142(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fCalc As Single
        If True Then
            fCalc = 0
            fCalc = fCalc + 999998
            fPrice = fCalc
            winPMC.SetPriceModValue("Base Price", fCalc)
            AddPricingHistory("Base Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78048, fPrice, False)
        End If
        ' These grille amounts are half or less of the narrow-band ones in
        ' GeneratePriceMods_PB9_R77141 (55 vs 110, 80 vs 159).
        If gaProps.iGAI = 3 Then
            fCalc = 0
            fCalc = fCalc + 55
            fPrice = fCalc
            winPMC.SetPriceModValue("Grille Price", fCalc)
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78049, fPrice, False)
        End If
        If gaProps.iGAI = 4 Then
            fCalc = 0
            fCalc = fCalc + 80
            fPrice = fCalc
            winPMC.SetPriceModValue("Grille Price", fCalc)
            AddPricingHistory("Grille Price", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78050, fPrice, False)
        End If
        ' Tan (404) and Kaki (537) are exclusive string matches and each needs the question
        ' visible, so at most one color amount is set.
        If winProps.QV22_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 404
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78051, fPrice, False)
        End If
        If winProps.QV22_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q22_BaseColor_BaseColor) Then
            fCalc = 0
            fCalc = fCalc + 537
            fPrice = fCalc
            winPMC.SetPriceModValue("Color Options", fCalc)
            AddPricingHistory("Color Options", fCalc, iUnit, -1, SubUnitTypes.NotDefined, -1, "=", 78052, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes by product type: PB_9_4LITE units go to GeneratePriceMods_PB9_R77208, and every other
    ''' type goes to GeneratePriceMods_PB9_R77207. The two tests are complements, so exactly one of
    ''' them runs per call.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77055(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> ProductTypes.PB_9_4LITE Then
            GeneratePriceMods_PB9_R77207(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.PB_9_4LITE Then
            GeneratePriceMods_PB9_R77208(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Passes the unit on to GeneratePriceMods_PB9_R77172 only when iGAI is 1 or 2; any other
    ''' value, including the 3 and 4 priced by other routines, does nothing here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77207(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If gaProps.iGAI = 2 OrElse gaProps.iGAI = 1 Then
            GeneratePriceMods_PB9_R77172(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
