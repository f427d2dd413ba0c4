' Sets a window's "Base Price" from its frame height, frame width and base jamb depth answer by
' walking a tree of size bands. Two entry methods start the walk: GeneratePriceMods_PB4_R60990
' splits on frame height, and GeneratePriceMods_PB4_R61010 splits on the jamb depth answer and
' then on height. Each height band hands off to a width table that holds fixed amounts. When a
' width band matches, the table writes its amount into winPMC and logs it with AddPricingHistory
' under that band's own id. Every band is closed above and open below, so no two bands in one
' method overlap.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Picks a width table by frame height, and a price is set only while D8_FrameHeightFree is
    ''' visible. Heights up to 71.375 go to R60991, heights above 71.375 up to 79.1875 go to R60995,
    ''' and heights above 79.1875 up to 81.1875 go to R61002. A height of 75, for example, fails the
    ''' first test because 75 &gt; 71.375 and then passes the second, so R60995 prices the width. A
    ''' height of exactly 71.375 goes to R60991, because each upper bound is inclusive.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60990(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Like the two bands below, this band needs IsVisible on D8_FrameHeightFree. The > 0 test is
        ' what keeps a zero or negative height out of R60991, which tests only the width.
        If winProps.DV8_FrameHeightValue <= 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue > 0 Then

            GeneratePriceMods_PB4_R60991(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The outer test gives the band's upper edge and the nested test gives its lower edge.
        ' Because the three height bands are disjoint, at most one of the three width tables runs
        ' for a window.
        If winProps.DV8_FrameHeightValue <= 79.1875 AndAlso _
        IsVisible(winProps.D8_FrameHeightFree) Then

            If winProps.DV8_FrameHeightValue > 71.375 AndAlso _
                IsVisible(winProps.D8_FrameHeightFree) Then

                GeneratePriceMods_PB4_R60995(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
        ' A height of exactly 81.1875 still reaches R61002. A height of 81.25, or any taller
        ' frame, matches no band, so this method leaves Base Price as it was.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso _
        IsVisible(winProps.D8_FrameHeightFree) Then

            If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso _
                IsVisible(winProps.D8_FrameHeightFree) Then

                GeneratePriceMods_PB4_R61002(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Width table for the shortest height band, with three bands priced at 768, 830 and 1628. Only
    ''' the narrowest band requires D9_FrameWidthFree to be visible and the width to be above 0. The
    ''' two wider bands test the width value alone. A width above 104.1875 sets nothing here, while
    ''' R60995 and R61002 continue to 123.625.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60991(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso _
        IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 0 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                ' dAddVal starts at 0 and adds a single constant, so it ends equal to that
                ' constant. dHCBLockVal copies it, and history records it as the group total next
                ' to the amount.
                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 768
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                ' Writes the band's amount to the "Base Price" entry of winPMC. AddPricingHistory
                ' then logs the same amount with the unit, an "=" marker and this band's id,
                ' 60969.
                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60969, dHCBLockVal, False)

            End If

        End If
        ' A width of exactly 59.375 stays in the first band at 768, because this band's lower
        ' bound is exclusive. A width of 65 lands here and records 830 under id 60992.
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso _
        winProps.DV9_FrameWidthValue > 59.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 830
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 60992, dHCBLockVal, False)

        End If
        ' A width of 100 is above 70.375 and at most 104.1875, so it prices at 1628. A width of
        ' exactly 104.1875 also prices at 1628.
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso _
        winProps.DV9_FrameWidthValue > 70.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1628
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 60993, dHCBLockVal, False)

        End If

    End Sub

    ''' <summary>
    ''' Width table for heights above 71.375 up to 79.1875. It has six bands with breakpoints at
    ''' 59.375, 70.375, 83.375, 94.25, 104.1875 and 123.625, priced at 768, 830, 1154, 1454, 1628
    ''' and 1790. Unlike R60991, every band here checks that D9_FrameWidthFree is visible at both
    ''' nesting levels, so a hidden width sets no price at all.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60995(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso _
        IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 0 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 768
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60994, dHCBLockVal, False)

            End If
        End If
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso _
            IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 59.375 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 830
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60996, dHCBLockVal, False)

            End If
        End If
        ' A width of 80 is above 70.375 and at most 83.375, so it records 1154 under id 60997. A
        ' width of 70.375 stays in the 830 band above.
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso _
            IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 70.375 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 1154
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60997, dHCBLockVal, False)

            End If
        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso _
            IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 83.375 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 1454
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60998, dHCBLockVal, False)

            End If
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso _
            IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 94.25 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 1628
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 60999, dHCBLockVal, False)

            End If
        End If
        ' This is the widest band in the table. Any width above 123.625 leaves Base Price unset
        ' for this height band.
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso _
            IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 104.1875 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 1790
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 61000, dHCBLockVal, False)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Width table for heights above 79.1875 up to 81.1875. Its breakpoints match R60995, and the
    ''' four wider amounts are the same. The two narrowest amounts are 769 and 829 instead of 768
    ''' and 830. As in R60991, only the narrowest band checks visibility.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61002(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso _
        IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 0 AndAlso _
                IsVisible(winProps.D9_FrameWidthFree) Then

                Dim dAddVal As Single
                dAddVal = 0
                dAddVal += 769
                Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

                winPMC.SetPriceModValue("Base Price", dAddVal)

                AddPricingHistory("Base Price", dAddVal, iUnit, _
                    -1, -1, -1, "=", 61001, dHCBLockVal, False)

            End If
        End If
        ' From this band on, only the width value is tested. A width with a value in range is
        ' priced whether or not D9_FrameWidthFree is visible.
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso _
        winProps.DV9_FrameWidthValue > 59.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 829
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61003, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso _
        winProps.DV9_FrameWidthValue > 70.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1154
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61004, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso _
        winProps.DV9_FrameWidthValue > 83.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1454
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61005, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso _
        winProps.DV9_FrameWidthValue > 94.25 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1628
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61006, dHCBLockVal, False)

        End If
        ' A width of 110 is above 104.1875 and at most 123.625, so it records 1790 under id 61007.
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso _
        winProps.DV9_FrameWidthValue > 104.1875 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1790
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61007, dHCBLockVal, False)

        End If

    End Sub

    ''' <summary>
    ''' Chooses a price tree from the base jamb depth answer, and each test compares the whole
    ''' string for equality. In VB a doubled quote inside a literal is one quote character, so the
    ''' first test matches the text 5 3/8 followed by an inch mark. Any other answer, including an
    ''' empty one, sets no price. Since a single string cannot equal two of these literals, at most
    ''' one branch runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61010(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If CBool(winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            GeneratePriceMods_PB4_R61011(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The two deeper jamb answers share one tree, so they price the same for equal sizes.
        If CBool(winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
            CBool(winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            GeneratePriceMods_PB4_R61026(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Height split for the first jamb depth. Heights above 0 up to 79.1875 go to R61012 with no
    ''' visibility check. Heights above 79.1875 up to 81.1875 go to R61019, but only if
    ''' D8_FrameHeightFree is visible. Heights at or below 0, or above 81.1875, set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61011(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV8_FrameHeightValue > 0 AndAlso _
        winProps.DV8_FrameHeightValue <= 79.1875 Then

            GeneratePriceMods_PB4_R61012(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso _
        IsVisible(winProps.D8_FrameHeightFree) Then

            If winProps.DV8_FrameHeightValue > 79.1875 AndAlso _
                IsVisible(winProps.D8_FrameHeightFree) Then

                GeneratePriceMods_PB4_R61019(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Width table for the lower height band of the first jamb depth. It has six bands with
    ''' breakpoints at 59.375, 70.375, 83.375, 94.25, 102.4375 and 121.9375, priced at 1172, 1261,
    ''' 1675, 1894, 2244 and 2511. Only the width value is tested, with the lower bound first, so a
    ''' width of 0 or less matches no band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61012(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue > 0 AndAlso _
        winProps.DV9_FrameWidthValue <= 59.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1172
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61009, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 70.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1261
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61213, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 83.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1675
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61214, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 94.25 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1894
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61215, dHCBLockVal, False)

        End If
        ' A width of 100 is above 94.25 and at most 102.4375, so it records 2244 under id 61216.
        ' The 102.4375 breakpoint differs from the 104.1875 used in the R60990 tables.
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso _
        winProps.DV9_FrameWidthValue <= 102.4375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2244
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61216, dHCBLockVal, False)

        End If
        ' Widths above 121.9375 fall outside every band, and Base Price is not set by this table.
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso _
        winProps.DV9_FrameWidthValue <= 121.9375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2511
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61217, dHCBLockVal, False)

        End If

    End Sub

    ''' <summary>
    ''' Width table for the upper height band of the first jamb depth, with the same breakpoints as
    ''' R61012. Only the two narrowest amounts differ, at 1184 and 1271. The four wider amounts
    ''' match R61012, but each band logs its own history id, so the history shows which height band
    ''' chose the price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61019(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue > 0 AndAlso _
        winProps.DV9_FrameWidthValue <= 59.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1184
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61018, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 70.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1271
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61020, dHCBLockVal, False)

        End If
        ' A width of 75 records 1675 under id 61022, the same amount as in R61012 but under a
        ' different id.
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 83.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1675
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61022, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 94.25 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1894
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61021, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso _
        winProps.DV9_FrameWidthValue <= 102.4375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2244
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61023, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso _
        winProps.DV9_FrameWidthValue <= 121.9375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2511
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61024, dHCBLockVal, False)

        End If

    End Sub

    ''' <summary>
    ''' Height split for the two deeper jamb answers, using the same edges as R61011 (0, 79.1875 and
    ''' 81.1875). Here both bands also require D8_FrameHeightFree to be visible, so a hidden height
    ''' sets no price even for the lower band. The lower band goes to R61028 and the upper band to
    ''' R61034.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61026(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV8_FrameHeightValue > 0 AndAlso _
        IsVisible(winProps.D8_FrameHeightFree) Then

            If winProps.DV8_FrameHeightValue <= 79.1875 AndAlso _
                IsVisible(winProps.D8_FrameHeightFree) Then

                GeneratePriceMods_PB4_R61028(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
        ' A height of exactly 79.1875 goes to R61028 through the first branch, because that bound
        ' is inclusive. Only heights above it reach R61034.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso _
        IsVisible(winProps.D8_FrameHeightFree) Then

            If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso _
                IsVisible(winProps.D8_FrameHeightFree) Then

                GeneratePriceMods_PB4_R61034(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Width table for the lower height band of the deeper jambs, with the same breakpoints as
    ''' R61012. The amounts are 1197, 1284, 1700, 1919, 2271 and 2538, and each one is 25 to 27
    ''' above the R61012 amount for the same width. Only the width value is tested.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61028(ByVal wsProps As WindowSetInfo_PB4, _
                                             ByVal winProps As WindowInfo_PB4, _
                                             ByVal gaProps As GrilleAppInfo_PB4, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue > 0 AndAlso _
        winProps.DV9_FrameWidthValue <= 59.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1197
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61025, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 70.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1284
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61013, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 83.375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1700
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61029, dHCBLockVal, False)

        End If
        ' A width of 90 is above 83.375 and at most 94.25, so it records 1919 under id 61015.
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso _
        winProps.DV9_FrameWidthValue <= 94.25 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 1919
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61015, dHCBLockVal, False)

        End If
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso _
        winProps.DV9_FrameWidthValue <= 102.4375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2271
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61031, dHCBLockVal, False)

        End If
        ' This is the widest band, ending at 121.9375. A width of 121.9375 still prices at 2538,
        ' and anything wider sets nothing.
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso _
        winProps.DV9_FrameWidthValue <= 121.9375 Then

            Dim dAddVal As Single
            dAddVal = 0
            dAddVal += 2538
            Dim dHCBLockVal As Single = dAddVal 'the full value of the group of price mods

            winPMC.SetPriceModValue("Base Price", dAddVal)

            AddPricingHistory("Base Price", dAddVal, iUnit, _
                -1, -1, -1, "=", 61039, dHCBLockVal, False)

        End If

    End Sub

End Class
