' Chooses and records a window's base price: a width dispatcher picks a band handler, each band
' handler picks a price table from the frame height and whether the sill is all PVC, and each
' price table sets "Base Price" from the base jamb depth answer. Every level passes the same five
' arguments down unchanged, and only the price tables write to winPMC and call AddPricingHistory.
' The all-PVC-sill result is computed at most once per winProps through the CFNotSet_IsAllPVCSill
' flag, so later blocks and later handlers given the same winProps reuse the stored answer. Height
' blocks act only when the free frame height field is visible, and a jamb depth answer outside the
' four listed strings sets no price here.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing


#Region "--== parent group: Price Mods | group: Frame Options | Block Title: Line Pricing ==--"


    ''' <summary>
    ''' Picks R82773 or R82774 by frame height. The cut-off is 81.1875 when the sill is not all PVC
    ''' and 81.5 when it is. If the height field is visible, exactly one of the four blocks calls a
    ''' table; if it is hidden, none does. Example: height 81.25 without an all-PVC sill fails block
    ''' one and matches block three, giving R82774. With an all-PVC sill the same height matches
    ''' block two, giving R82773.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64428(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        ' Lower band for sills that are not all PVC: heights up to and including 81.1875.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            ' The custom condition is evaluated lazily. It is called only while the not-set flag
            ' is true, and the flag is then cleared, so the later blocks read the stored
            ' CF_IsAllPVCSill instead of calling CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The local copy is only tested, and in this block it is negated, so this branch fires
            ' for sills that are not all PVC.
            Dim objnot64428 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64428) Then
                GeneratePriceMods_PB7_R82773(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Lower band for all-PVC sills reaches 81.5. A height above 81.1875 but no more than 81.5
        ' therefore still gets the lower table when the sill is all PVC.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64428 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64428) Then
                GeneratePriceMods_PB7_R82773(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Upper band for sills that are not all PVC. It is the exact complement of block one, so
        ' every visible height for such a sill reaches one of the two tables.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64428 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64428) Then
                GeneratePriceMods_PB7_R82774(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Upper band for all-PVC sills starts strictly above 81.5, the complement of block two. A
        ' height of exactly 81.5 stays in the lower table.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64428 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64428) Then
                GeneratePriceMods_PB7_R82774(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sets the base price from the base jamb depth answer. The answer is compared as exact text
    ''' that ends in a double-quote character (ChrW(34)). 5 3/8 or 5 1/2 gives 8075, and 7 1/4 or 6
    ''' 5/8 gives 8222. The two tests cannot both match, so at most one price is written. Any other
    ''' answer, including one with different spacing or no quote mark, writes nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82773(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' Each branch sends the same constant to SetPriceModValue and AddPricingHistory. The
        ' history entry also carries a numeric id that differs per branch (64427 here, 64426
        ' below), which tells the two outcomes apart.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            ' tempValue is reset and then incremented, so the stored price equals the constant
            ' exactly. basePrice mirrors it for the history call.
            tempValue = 0
            tempValue += 8075
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64427, basePrice, False)
        End If
        ' Deeper jamb answers get the higher price. This test is independent of the first, and
        ' only the order of the OR operands differs from the other tables.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 8222
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64426, basePrice, False)
        End If


    End Sub


    ''' <summary>
    ''' Table for taller frames in the R64428 group. The shallower depths 5 3/8 and 5 1/2 give
    ''' 10557, and 7 1/4 and 6 5/8 give 10731, each logged with its own id (74994, 74995).
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82774(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' The match is the same exact-text comparison as in the other tables, so an answer that
        ' differs only in formatting sets no base price.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 10557
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74994, basePrice, False)
        End If
        ' The prices in this table are the same as in R82776, but the history ids differ, so the
        ' two can still be told apart in the pricing history.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 10731
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74995, basePrice, False)
        End If


    End Sub


    ''' <summary>
    ''' Same height dispatch as R64428, with the same 81.1875 and 81.5 cut-offs and the same cached
    ''' sill check, but it routes to R82775 for shorter frames and R82776 for taller ones. Example:
    ''' an all-PVC sill at height 81.4 matches only block two and gets R82775. A non-PVC sill at the
    ''' same height matches only block three and gets R82776.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64434(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        ' Non-PVC lower band. The cached flag may already have been set by an earlier handler
        ' working on the same winProps, and in that case CustomCondition is not called here.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64434 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64434) Then
                GeneratePriceMods_PB7_R82775(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC lower band, up to 81.5 inclusive.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64434 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64434) Then
                GeneratePriceMods_PB7_R82775(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Non-PVC upper band, above 81.1875.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64434 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64434) Then
                GeneratePriceMods_PB7_R82776(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC upper band, above 81.5. Together with the block above, each visible height
        ' yields one table call.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64434 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64434) Then
                GeneratePriceMods_PB7_R82776(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Lower-height table for the R64434 group: 9043 for 5 3/8 or 5 1/2, and 9217 for 6 5/8 or 7
    ''' 1/4. The second test lists its depths in the opposite order to the other tables, which does
    ''' not change which answers match.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82775(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' History ids here are 64429 and 64431. The price is written to winPMC before the history
        ' entry is added.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 9043
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64429, basePrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34)) Then
            tempValue = 0
            tempValue += 9217
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64431, basePrice, False)
        End If


    End Sub

    ''' <summary>
    ''' Upper-height table for the R64434 group. It uses 10557 and 10731, the same figures as
    ''' R82774, with history ids 74996 and 74997.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82776(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' An answer that matches neither depth pair leaves both branches skipped, and nothing is
        ' written for this unit.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 10557
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74996, basePrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34)) Then
            tempValue = 0
            tempValue += 10731
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74997, basePrice, False)
        End If


    End Sub


    ''' <summary>
    ''' Routes on frame width to one band handler. The bands are (0, 90.125], (90.125, 106.625],
    ''' (106.625, 126.125] and (126.125, 142.5]. Each lower bound is exclusive and each upper bound
    ''' inclusive, so the bands do not overlap and at most one handler runs. Example: width 100
    ''' falls only in the second band and calls R64422. Width 90.125 stays in the first band and
    ''' calls R64415.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64616(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        ' A width of zero or less matches no band, so no base price is chosen.
        If (winProps.DV5_FrameWidthValue <= 90.125 AndAlso winProps.DV5_FrameWidthValue > 0) Then
            GeneratePriceMods_PB7_R64415(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' The lower bound matches the first band's inclusive top, so 90.125 is not priced twice.
        If (winProps.DV5_FrameWidthValue <= 106.625 AndAlso winProps.DV5_FrameWidthValue > 90.125) Then
            GeneratePriceMods_PB7_R64422(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Third band, written with the conditions in the opposite order. It covers widths above
        ' 106.625 up to 126.125.
        If (winProps.DV5_FrameWidthValue > 106.625 AndAlso winProps.DV5_FrameWidthValue <= 126.125) Then
            GeneratePriceMods_PB7_R64424(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Last band. Widths above 142.5 match nothing here and get no base price from this
        ' dispatcher.
        If (winProps.DV5_FrameWidthValue <= 142.5 AndAlso winProps.DV5_FrameWidthValue > 126.125) Then
            GeneratePriceMods_PB7_R64430(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub

    ''' <summary>
    ''' Height handler for the narrowest width band. It uses the same four-block pattern and
    ''' cut-offs as R64428 and sends shorter frames to R82777 and taller ones to R82778. The cached
    ''' sill flag lives on winProps, so the first block that finds it unset evaluates it for the
    ''' rest.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64415(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        ' Non-PVC sills at or below 81.1875 use the lower table.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64415 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64415) Then
                GeneratePriceMods_PB7_R82777(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC sills at or below 81.5 use the lower table.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64415 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64415) Then
                GeneratePriceMods_PB7_R82777(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Non-PVC sills above 81.1875 use the upper table.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64415 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64415) Then
                GeneratePriceMods_PB7_R82778(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC sills above 81.5 use the upper table. A hidden height field skips all four
        ' blocks.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64415 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64415) Then
                GeneratePriceMods_PB7_R82778(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Lower-height table for the narrowest width band, and the lowest prices in this group: 6571
    ''' for 5 3/8 or 5 1/2, and 6706 for 7 1/4 or 6 5/8, logged as 64414 and 64416.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82777(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' As in every table, the shallower pair is tested first, but the order has no effect
        ' because only one answer string can match.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 6571
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64414, basePrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 6706
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64416, basePrice, False)
        End If


    End Sub

    ''' <summary>
    ''' Upper-height table for the narrowest width band: 9599 for 5 3/8 or 5 1/2, and 9734 for 7 1/4
    ''' or 6 5/8, with ids 74998 and 74999.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82778(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' The tall-frame price rises by 3028 over R82777 for the shallower depths (9599 versus
        ' 6571).
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 9599
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74998, basePrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 9734
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 74999, basePrice, False)
        End If


    End Sub

    ''' <summary>
    ''' Height handler for the second width band, above 90.125 and up to 106.625. It uses the same
    ''' cut-offs and the same sill logic, and routes to R82779 for shorter frames and R82780 for
    ''' taller ones.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64422(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        ' Non-PVC lower band.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64422 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64422) Then
                GeneratePriceMods_PB7_R82779(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC lower band, which extends to 81.5.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64422 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64422) Then
                GeneratePriceMods_PB7_R82779(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' Non-PVC upper band.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim objnot64422 As Boolean = (winProps.CF_IsAllPVCSill)
            If (Not objnot64422) Then
                GeneratePriceMods_PB7_R82780(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


        ' All-PVC upper band. For a visible height, exactly one of these four blocks calls a
        ' table.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            Dim obj64422 As Boolean = (winProps.CF_IsAllPVCSill)
            If (obj64422) Then
                GeneratePriceMods_PB7_R82780(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Lower-height table for the second width band: 7076 for 5 3/8 or 5 1/2, and 7223 for 7 1/4 or
    ''' 6 5/8, recorded with ids 64420 and 64421.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82779(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' The deeper pair costs 147 more than the shallower pair here (7223 versus 7076).
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 7076
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64420, basePrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 7223
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 64421, basePrice, False)
        End If


    End Sub

    ''' <summary>
    ''' Upper-height table for the second width band: 8600 for 5 3/8 or 5 1/2, and 8747 for 7 1/4 or
    ''' 6 5/8, recorded with ids 75000 and 75001.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82780(ByVal wsProps As WindowSetInfo_PB7, _
                   ByVal winProps As WindowInfo_PB7, _
                   ByVal gaProps As GrilleAppInfo_PB7, _
                   ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                   ByVal iUnit As Integer)

        Dim basePrice As Single
        Dim tempValue As Single


        ' The same exact-text comparison applies, so a depth answer outside the four strings
        ' leaves the base price unset by this table.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2" & ChrW(34)) Then
            tempValue = 0
            tempValue += 8600
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 75000, basePrice, False)
        End If
        ' This is the last table in the region. Like the others, it sets the price with "=" and
        ' does not add to any earlier value.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4" & ChrW(34) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8" & ChrW(34)) Then
            tempValue = 0
            tempValue += 8747
            basePrice = tempValue
            winPMC.SetPriceModValue("Base Price", tempValue)
            AddPricingHistory("Base Price", tempValue, iUnit, -1, -1, -1, "=", 75001, basePrice, False)
        End If


    End Sub


#End Region

End Class
