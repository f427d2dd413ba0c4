Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Mods"
    ''' <summary>
    ''' Routes Base Price by product type, width and operating panel answer, then applies
    ''' width-banded grille and colour prices. The Base Price bands for iPType 25 reach up to
    ''' 105.625, but the grille and colour bands stop at 104.1875.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63039(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63473 - Series GM (71); Iron Series / 18 kg./H.D.Installation Clip at Block
        If winProps.iPType = ProductTypes.ST_GROUP_TYPE_SINGLES AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Only ST_GROUP_TYPE_SINGLES with a visible frame width above 0 and up to 70.375
            ' reaches R63155. A width of 0 or below gets no base price from this method.
            Call GeneratePriceMods_PB7_R63155(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Price for: 63474 - Series GM (71); Iron Series / 20 kg./H.D.Installation Clip at Block
        'Price for: 62469 - Series GM (71); Iron Series / 15 kg.Std.Installation Clip at Block
        If winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            ' The condition above is three AndAlso groups joined by OrElse. AndAlso binds tighter,
            ' so each group repeats its own type, width and panel checks. Only the panel answer
            ' differs between groups.
            Call GeneratePriceMods_PB7_R64487(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Price for: 63475 - Series GM (71); Iron Series / 20 kg./H.D.Std. Fin. Clip at ESP
        'Price for: 62470 - Series GM (71); Iron Series / 15 kg.Std.Installation Clip at ESP
        If winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.iPType = 25 AndAlso winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            ' Widths above 70.375 up to 104.1875, with these panel answers, also passed the
            ' previous test. So R64487 runs and then R63156 runs. For each jamb depth both set the
            ' same Base Price amount (10442 or 10589), each under its own history id. Widths above
            ' 104.1875 up to 105.625 reach only R63156.
            Call GeneratePriceMods_PB7_R63156(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Price for: 63481 - Series GM (71); Iron Series / Screen
        'Price for: 63482 - Series GM (71); Iron Series / Screen
        'Price for: 63483 - Series GM (71); Iron Series / Screen
        'Price for: 63484 - Series GM (71); Iron Series / Screen
        'Price for: 63485 - Series GM (71); Iron Series / Tan
        'Price for: 63486 - Series GM (71); Iron Series / Tan
        'Price for: 63487 - Series GM (71); Iron Series / Kaki
        'Price for: 63488 - Series GM (71); Iron Series / Kaki
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso gaProps.iGAI = 3 Then
            ' The grille and colour blocks below do not test the product type. The width bands
            ' split at 70.375 and 104.1875. A width of 0 or below, a width above 104.1875, or a
            ' hidden width field gets none of these prices.
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            ' fCP starts at 0 and gets one constant, so the amount is fixed. The width only picks
            ' the band, not the amount: for iGAI 3 the price is 270 below the 70.375 split and 409
            ' above it.
            fCP += 270.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63481, fLastPrice, False)

        End If

        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso gaProps.iGAI = 3 Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 409.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63482, fLastPrice, False)

        End If

        ' iGAI 3 and 4 are separate values and the two width bands do not overlap. So at most one
        ' Grille Price block in this method runs for a window.
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso gaProps.iGAI = 4 Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 390.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63483, fLastPrice, False)

        End If

        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso gaProps.iGAI = 4 Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 588.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63484, fLastPrice, False)

        End If

        ' Colour answers are compared as exact text. Only "Tan" and "Kaki" are priced here, and
        ' only while the base colour question is visible.
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV41_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 809.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63485, fLastPrice, False)

        End If

        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV41_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 1213.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63486, fLastPrice, False)

        End If

        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV41_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 1073.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63487, fLastPrice, False)

        End If

        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.QV41_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 1617.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63488, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' Base Price by jamb depth. Answers are matched as exact strings that include the inch mark
    ''' ("" in source is one quote character). Any other depth answer leaves Base Price unset here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63155(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63473 - Series GM (71); Iron Series / 18 kg./H.D.Installation Clip at Block
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(6461 EMPTY,0,6461)
            fCP += 6461.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63473, fLastPrice, False)

        End If

        'Price for: 64340 - Series GM (71); Iron Series / 18 kg./H.D.Installation Clip at Block
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(6583 EMPTY,0,6583)
            fCP += 6583.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 64340, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' Same jamb-depth split as R63155 with higher amounts: 10442 for 5 1/2" or 5 3/8", and 10589
    ''' for 6 5/8" or 7 1/4". R63039 calls it for iPType 25 and widths above 70.375 up to 104.1875.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64487(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63477 - Series GM (71); Iron Series / 20 kg./H.D.Installation Clip at Block
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(10442 EMPTY,0,10442)
            fCP += 10442.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63477, fLastPrice, False)

        End If

        'Price for: 64488 - Series GM (71); Iron Series / 20 kg./H.D.Installation Clip at Block
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(10589 EMPTY,0,10589)
            fCP += 10589.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 64488, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' Sets the same amounts as R64487 for the same depths; only the history ids differ (64486 and
    ''' 64339). Listing 5 3/8" first in the test changes nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63156(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 64486 - Series GM (71); Iron Series / 20 kg./H.D.Std. Fin. Clip at ESP
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(10442 EMPTY,0,10442)
            fCP += 10442.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 64486, fLastPrice, False)

        End If

        'Price for: 64339 - Series GM (71); Iron Series / 20 kg./H.D.Std. Fin. Clip at ESP
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Window
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(10589 EMPTY,0,10589)
            fCP += 10589.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 64339, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' No width band here, so the grille and colour amounts are flat for every window that reaches
    ''' this method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63040(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63689 - Series GM (71); Iron Series / Base Price
        If True Then
            ' The condition is always True, so this Base Price is set on every call, whatever
            ' options are chosen.
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: Light
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: SubUnit
            'PMLEVEL: 
            'LKUPTAB2: 
            'PMCALCAREA: Base Price
            'UNIT: None
            Dim fCP As Single = 0.0
            'IF(999998 EMPTY,0,999998)
            fCP += 999998.0F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Base Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Base Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63689, fLastPrice, False)

        End If

        'Price for: 63691 - Series GM (71); Iron Series / Grille Price
        If gaProps.iGAI = 3 Then
            ' iGAI 3 and 4 are separate values, so at most one of the two grille blocks runs.
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            ' Fractional amounts such as 22.5 and 32.5 are held exactly in Single, so no rounding
            ' enters the price or the history.
            fCP += 22.5000F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63691, fLastPrice, False)

        End If

        'Price for: 63692 - Series GM (71); Iron Series / Grille Price
        If gaProps.iGAI = 4 Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Grille Price
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 32.5000F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Grille Price", fCP)
            ' Add pricing history record
            AddPricingHistory("Grille Price", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63692, fLastPrice, False)

        End If

        'Price for: 63693 - Series GM (71); Iron Series / Tan
        If winProps.QV41_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            ' Tan and Kaki are separate answers, so at most one colour price is set. Both also
            ' need the base colour question to be visible.
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 165.000F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63693, fLastPrice, False)

        End If

        'Price for: 63694 - Series GM (71); Iron Series / Kaki
        If winProps.QV41_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q41_BaseColor_BaseColor) Then
            Dim fLastPrice As Single
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Color Options
            'UNIT: None
            Dim fCP As Single = 0.0
            fCP += 219.000F
            fLastPrice = fCP
            winPMC.SetPriceModValue("Color Options", fCP)
            ' Add pricing history record
            AddPricingHistory("Color Options", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63694, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' Sill Finish for the aluminium sill finishes. The first two blocks set the value from a width
    ''' lookup and the third deducts one. Block order matters for the deduction.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62964(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63849 - Series GM (71); Mecano / Sill Finish
        If winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" Then
            Dim fLastPrice As Single
            ' Each block declares its own Return_Code; only the lookup call fills it.
            Dim Return_Code As PricingReturnCodes
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Sill Finish
            'UNIT: None
            Dim fCP As Single = 0.0
            'LKUPTAB(Slider PVC Sill Clear Anodized,0,,LINEARF(InMemoryDim UnitWidth, 48, 0, 0),0,0,0)
            fCP = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", winPMC.ContainingUnit.Width, 0, Return_Code, m_iPriceBookID)
            ' Return_Code is not read after the lookup, so the returned amount is applied and
            ' recorded as it comes back. The lookup receives the containing unit's width, so the
            ' price follows the whole unit, not this window.
            fLastPrice = fCP
            winPMC.SetPriceModValue("Sill Finish", fCP)
            ' Add pricing history record
            AddPricingHistory("Sill Finish", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63849, fLastPrice, False)

        End If

        'Price for: 63850 - Series GM (71); Mecano / Sill Finish
        If winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" Then
            ' An answer cannot be both Clear and Champagne, so only one of the two set blocks
            ' runs.
            Dim fLastPrice As Single
            Dim Return_Code As PricingReturnCodes
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Sill Finish
            'UNIT: None
            Dim fCP As Single = 0.0
            'LKUPTAB(Slider PVC Sill Champagne Anodized,0,,LINEARF(InMemoryDim UnitWidth, 48, 0, 0),0,0,0)
            fCP = DataAccess.LookupPricingDim("Slider PVC Sill Champagne Anodized", "0", winPMC.ContainingUnit.Width, 0, Return_Code, m_iPriceBookID)
            fLastPrice = fCP
            winPMC.SetPriceModValue("Sill Finish", fCP)
            ' Add pricing history record
            AddPricingHistory("Sill Finish", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63850, fLastPrice, False)

        End If

        'Price for: 63851 - Series GM (71); Mecano / Sill Finish
        If winProps.iSeriesID = 19 AndAlso winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(winProps.Q45_Frame_SillFinish) Then
            ' This test checks the series and whether the sill finish question is visible, but not
            ' the sill type. It can therefore run without the Aluminum Sill answer. In that case
            ' it deducts from whatever Sill Finish value winPMC already holds.
            Dim fLastPrice As Single
            ' The table name passed below ends in a space, just as in the LKUPTAB comment. It is
            ' passed exactly as written.
            Dim Return_Code As PricingReturnCodes
            'Do not remove these comments
            'SubUnitType: Frame
            'LKUPTAB: Slider BVEP Champagne Anodized Sill 
            'PMTYP: C
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Sill Finish
            'UNIT: None
            Dim fCP As Single = 0.0
            'LKUPTAB(Slider BVEP Champagne Anodized Sill ,0,,LINEARF(InMemoryDim UnitWidth, 36, 0, 0, Width),0,0,0)
            fCP = DataAccess.LookupPricingDim("Slider BVEP Champagne Anodized Sill ", "0", winPMC.ContainingUnit.Width, 0, Return_Code, m_iPriceBookID)
            ' fLastPrice is taken before the subtraction, so the history record gets the deducted
            ' amount (45 in the example) next to the result (75), with "-" as the operator.
            fLastPrice = fCP
            ' This block deducts instead of setting. The looked-up amount is subtracted from the
            ' Sill Finish value already held in winPMC. It must stay after the Champagne set block
            ' above, or it will deduct from an older value. Example: 120 already set and 45 looked
            ' up leaves 75.
            fCP = winPMC.GetPriceModValue("Sill Finish") - fCP
            winPMC.SetPriceModValue("Sill Finish", fCP)
            ' Add pricing history record
            AddPricingHistory("Sill Finish", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "-", 63851, fLastPrice, False)

        End If


    End Sub

    ''' <summary>
    ''' Dispatch by series: 5 or 4 go to R63127, and 19, 2 or 6 go to R63128. The two sets do not
    ''' share a value, so at most one call runs. Any other series gets no Sill Finish from here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62965(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
            Call GeneratePriceMods_PB7_R63127(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 Then
            Call GeneratePriceMods_PB7_R63128(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


    End Sub

    ''' <summary>
    ''' Same two aluminium sill finishes as the first blocks of R62964, but priced from the Panel SL
    ''' Ren S2 tables by unit width. It has no deducting block.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63127(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price for: 63785 - Series GM (71); Standley Ren & Super 2 Panels / Sill Finish
        If winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" Then
            ' The answer is compared as spelled, "Clear Annodized", while the Champagne test uses
            ' "Anodized". Each string must match the answer text exactly, or that finish is not
            ' priced.
            Dim fLastPrice As Single
            Dim Return_Code As PricingReturnCodes
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Sill Finish
            'UNIT: None
            Dim fCP As Single = 0.0
            'LKUPTAB(Panel SL REN S2 Sill Clear Ann.,0,,LINEARF(InMemoryDim UnitWidth, 48, 5, 0),0,0,0)
            fCP = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Clear Ann.", "0", winPMC.ContainingUnit.Width, 0, Return_Code, m_iPriceBookID)
            fLastPrice = fCP
            winPMC.SetPriceModValue("Sill Finish", fCP)
            ' Add pricing history record
            AddPricingHistory("Sill Finish", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63785, fLastPrice, False)

        End If

        'Price for: 63786 - Series GM (71); Standley Ren & Super 2 Panels / Sill Finish
        If winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" Then
            ' With any sill type other than Aluminum Sill, neither block runs and Sill Finish is
            ' left as it was.
            Dim fLastPrice As Single
            Dim Return_Code As PricingReturnCodes
            'Do not remove these comments
            'SubUnitType: 
            'LKUPTAB: 
            'PMTYP: U
            'PMTYPBY: Unit
            'PMLEVEL: Window
            'LKUPTAB2: 
            'PMCALCAREA: Sill Finish
            'UNIT: None
            Dim fCP As Single = 0.0
            'LKUPTAB(Panel SL Ren S2 Sill Champagne Ann.,0,,LINEARF(InMemoryDim UnitWidth, 48, 0, 0),0,0,0)
            fCP = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Champagne Ann.", "0", winPMC.ContainingUnit.Width, 0, Return_Code, m_iPriceBookID)
            fLastPrice = fCP
            winPMC.SetPriceModValue("Sill Finish", fCP)
            ' Add pricing history record
            AddPricingHistory("Sill Finish", fCP, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 63786, fLastPrice, False)

        End If


    End Sub

#End Region


End Class
