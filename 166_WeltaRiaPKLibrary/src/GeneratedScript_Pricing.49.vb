' Sets a window's "Base Price" modifier in winPMC from its product type, jamb depth answer, frame
' height and frame width, and logs each price it sets through AddPricingHistory. Dispatcher
' methods split first on product type (R59546, R59365), then on the jamb depth text (R60226,
' R60000), then on frame height (R59547, R59556), passing the same five arguments down unchanged.
' Leaf methods compare the width, or width and height together, against fixed values and write a
' constant price. Within each leaf method the cases share no input, so one call sets the base
' price at most once. An input that fits no case makes no call to SetPriceModValue.
Imports System.Math
Imports WeltaRia.PKLibrary.Common
Imports ZALDETIA.PK.PBProduct
Imports ZALDETIA.PK.PBProduct.PB4

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Sets the base price from frame width alone, in four half-open bands: (0, 32.8125], (32.8125,
    ''' 38.3125], (38.3125, 44.8125] and (44.8125, 50.25]. The bands share no value, so at most one
    ''' branch runs. A width of 0 or less, a width above 50.25, or a hidden width field leaves the
    ''' base price unset. Example: a width of 40 fails the first two bands, passes 38.3125 &lt; 40
    ''' &lt;= 44.8125 and gets 883.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59995(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        ' The outer test gives the band's lower edge and the inner test its upper edge, so this
        ' band covers widths above 0 up to and including 32.8125.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.8125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


                'Set the window's base price:
                dWinBasePrice = 0
                Dim vbLocalSingle_1 = 0.0!

                ' The price is reset to zero first, so the value written is the constant alone (0
                ' + 637.5 = 637.5), not a sum across bands.
                dWinBasePrice = dWinBasePrice + CSng(637.5)
                ' This copy, taken after the addition, is the result value handed to
                ' AddPricingHistory alongside the price itself.
                vbLocalSingle_1 = CSng(dWinBasePrice)
                ' Every branch in this file writes under this same "Base Price" key.
                winPMC.SetPriceModValue("Base Price", dWinBasePrice)
                ' Logs the step with the unit number, the "=" operator and this branch's own
                ' number, 59994. The three -1 arguments and the final False are the same in every
                ' history call in this file.
                AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59994, vbLocalSingle_1, False)
            End If

        End If


        ' The lower bound is exclusive, so a width of exactly 32.8125 is priced by the first band
        ' and fails here.
        If winProps.DV9_FrameWidthValue > 32.8125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.3125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


                'Set the window's base price:
                dWinBasePrice = 0
                Dim vbLocalSingle_2 = 0.0!

                dWinBasePrice = dWinBasePrice + CSng(681.0)
                vbLocalSingle_2 = CSng(dWinBasePrice)
                winPMC.SetPriceModValue("Base Price", dWinBasePrice)
                ' Each band passes its own number to the history (here 59996), so the log shows
                ' which band set the price. The numbers do not follow width order.
                AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59996, vbLocalSingle_2, False)
            End If

        End If


        ' Covers widths above 38.3125 up to and including 44.8125.
        If winProps.DV9_FrameWidthValue > 38.3125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.8125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


                'Set the window's base price:
                dWinBasePrice = 0
                Dim vbLocalSingle_3 = 0.0!

                dWinBasePrice = dWinBasePrice + CSng(883.0)
                vbLocalSingle_3 = CSng(dWinBasePrice)
                winPMC.SetPriceModValue("Base Price", dWinBasePrice)
                AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59992, vbLocalSingle_3, False)
            End If

        End If


        ' This is the widest band: frames above 50.25 get no base price from this method.
        If winProps.DV9_FrameWidthValue > 44.8125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


                'Set the window's base price:
                dWinBasePrice = 0
                Dim vbLocalSingle_4 = 0.0!

                dWinBasePrice = dWinBasePrice + CSng(991.5)
                vbLocalSingle_4 = CSng(dWinBasePrice)
                winPMC.SetPriceModValue("Base Price", dWinBasePrice)
                AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59998, vbLocalSingle_4, False)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Chooses between two price chains by product type. Every type other than PoleBarnWindow4PN2
    ''' goes through R60226, and PoleBarnWindow4PN2 goes through R60000. The two tests are exact
    ''' opposites, so exactly one of the two calls runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59546(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.iPType <> ProductTypes.PoleBarnWindow4PN2 Then
            GeneratePriceMods_PB4_R60226(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.iPType = ProductTypes.PoleBarnWindow4PN2 Then
            ' The PN2 chain uses its own jamb depth answers and frame sizes.
            GeneratePriceMods_PB4_R60000(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Routes non-PN2 windows by the jamb depth answer text. "5 3/8" inch goes to R59547, while "6
    ''' 5/8" and "7 1/4" inch go to R59556. Any other answer matches neither test, and no base price
    ''' is set.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R60226(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB4_R59547(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Both deeper jamb depths are priced from the same tables, so either answer leads to the
        ' same method.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R59556(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Picks a price table by frame height, compared for exact equality: 79.1875 goes to R59550 and
    ''' 81.1875 to R59553. Both values are whole numbers plus sixteenths, so a Single holds them
    ''' exactly. A height such as 79.19 matches neither value and sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59547(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59550(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59553(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Price table for the 5 3/8 inch jamb at height 79.1875. Width 59.375 gives 1790 and width
    ''' 70.375 gives 1989. The width must equal one of these values exactly, and its field must be
    ''' visible; any other width leaves the base price unset.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59550(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        If winProps.DV9_FrameWidthValue = 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1790.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            ' 59530 tags this case in the pricing history.
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59530, vbLocalSingle_1, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            ' The wider frame costs 199 more at this height: 1989 - 1790.
            dWinBasePrice = dWinBasePrice + CSng(1989.0)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59551, vbLocalSingle_2, False)
        End If

    End Sub
    ''' <summary>
    ''' Same two widths as R59550, but for height 81.1875. Each price is 16 above the matching one
    ''' there, for example 1806 against 1790 at width 59.375.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59553(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        If winProps.DV9_FrameWidthValue = 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1806.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59554, vbLocalSingle_1, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            ' The width step stays at 199 here as well: 2005 - 1806.
            dWinBasePrice = dWinBasePrice + CSng(2005.0)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59552, vbLocalSingle_2, False)
        End If

    End Sub
    ''' <summary>
    ''' Deeper-jamb counterpart of R59547, routing the same two exact heights to R59557 and R59560.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59556(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59557(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59560(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Deeper jamb at height 79.1875 gives 1814 and 2013. Each is 24 above the 5 3/8 inch table at
    ''' the same size, for example 1814 - 1790 = 24.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59557(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        If winProps.DV9_FrameWidthValue = 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1814.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59555, vbLocalSingle_1, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(2013.0)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59558, vbLocalSingle_2, False)
        End If

    End Sub
    ''' <summary>
    ''' Deeper jamb at height 81.1875 gives 1830 and 2029, each 16 above R59557, just as R59553 sits
    ''' 16 above R59550. Trace: a non-PN2 window with jamb "7 1/4", height 81.1875 and width 70.375
    ''' goes R59546, R60226, R59556, R59560 and gets 2029.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59560(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        If winProps.DV9_FrameWidthValue = 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1830.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59561, vbLocalSingle_1, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(2029.0)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59559, vbLocalSingle_2, False)
        End If

    End Sub
    ''' <summary>
    ''' PN2 counterpart of R60226. Here the shallow jamb answer is "5 1/2" rather than "5 3/8", so a
    ''' PN2 window answering "5 3/8" gets no base price from this chain.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R60000(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            GeneratePriceMods_PB4_R60001(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' The deeper PN2 jamb depths share one table, as they do on the non-PN2 path.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R60004(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Prices PN2 windows with the 5 1/2 inch jamb from width and height together, one test per
    ''' pair. It covers two widths (32.5625, 38.0625) against two heights (79.1875, 81.1875). Each
    ''' pair appears once, so at most one branch runs. The taller height adds 8: 895 to 903, and
    ''' 994.5 to 1002.5.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R60001(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        ' All of the equality tests and both visibility checks must hold. A hidden height field
        ' blocks the price even when the width matches.
        If winProps.DV9_FrameWidthValue = 32.5625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(895.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 59999, vbLocalSingle_1, False)
        End If

        ' The wider frame adds 99.5 at this height: 994.5 - 895.
        If winProps.DV9_FrameWidthValue = 38.0625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(994.5)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60005, vbLocalSingle_2, False)
        End If

        If winProps.DV9_FrameWidthValue = 32.5625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_3 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(903.0)
            vbLocalSingle_3 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60003, vbLocalSingle_3, False)
        End If

        If winProps.DV9_FrameWidthValue = 38.0625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_4 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1002.5)
            vbLocalSingle_4 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60006, vbLocalSingle_4, False)
        End If

    End Sub
    ''' <summary>
    ''' Deeper-jamb PN2 table with the same four size pairs. Each price is 12 above R60001 at the
    ''' same size, for example 907 against 895. Trace: a PN2 window with jamb "6 5/8", width 38.0625
    ''' and height 81.1875 goes R59546, R60000, R60004 and gets 1014.5.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R60004(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        Dim dWinBasePrice As Single = 0.0


        If winProps.DV9_FrameWidthValue = 32.5625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_1 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(907.0)
            vbLocalSingle_1 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60002, vbLocalSingle_1, False)
        End If

        If winProps.DV9_FrameWidthValue = 38.0625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_2 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1006.5)
            vbLocalSingle_2 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60007, vbLocalSingle_2, False)
        End If

        If winProps.DV9_FrameWidthValue = 32.5625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_3 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(915.0)
            vbLocalSingle_3 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60009, vbLocalSingle_3, False)
        End If

        ' The largest size pair here gives the highest PN2 price in this file: 1002.5 plus the 12
        ' deeper-jamb step.
        If winProps.DV9_FrameWidthValue = 38.0625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then


            'Set the window's base price:
            dWinBasePrice = 0
            Dim vbLocalSingle_4 = 0.0!

            dWinBasePrice = dWinBasePrice + CSng(1014.5)
            vbLocalSingle_4 = CSng(dWinBasePrice)
            winPMC.SetPriceModValue("Base Price", dWinBasePrice)
            AddPricingHistory("Base Price", dWinBasePrice, iUnit, -1, -1, -1, "=", 60008, vbLocalSingle_4, False)
        End If

    End Sub
    ''' <summary>
    ''' Same product-type split as R59546, but leading to R60213 for non-PN2 types and to R60119 for
    ''' PoleBarnWindow4PN2. The tests are opposites, so exactly one of the two runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R59365(ByVal wsProps As WindowSetInfo_PB4,
                                    ByVal winProps As WindowInfo_PB4,
                                    ByVal gaProps As GrilleAppInfo_PB4,
                                    ByVal winPMC As PriceModContainer,
                  ByVal iUnit As Integer)
        ' PoleWindowAssembly Price Mods (Product Level)


        If winProps.iPType <> ProductTypes.PoleBarnWindow4PN2 Then
            GeneratePriceMods_PB4_R60213(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.iPType = ProductTypes.PoleBarnWindow4PN2 Then
            GeneratePriceMods_PB4_R60119(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
End Class
