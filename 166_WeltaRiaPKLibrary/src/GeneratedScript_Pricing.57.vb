' Prices a window unit by routing its frame height, frame width and questionnaire answers through
' chains of range and text checks until a width table sets a fixed amount. Two dispatchers start
' the chains. R59631 splits on frame height alone, while R60014 first splits on the base jamb
' depth answer, then on height, and also looks up a V-Groove glass price from the containing
' unit's width. Each width table in this file writes its amount into the shared PriceModContainer
' passed as winPMC and records the same value through AddPricingHistory with an id unique to that
' band. Size tests match only while IsVisible holds for the matching free-entry field, and every
' band is open below and closed above, so a dispatcher reaches at most one Base Price band per
' call.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Chooses which width table prices the unit from the frame height, and only while IsVisible
    ''' holds for D8_FrameHeightFree. Heights in (0, 71.375] go to R59632, heights in (71.375,
    ''' 79.1875] go to R59636, and heights in (79.1875, 81.1875] go to R59643. Because each band
    ''' excludes its lower bound, a height of exactly 71.375 lands only in the first band. A height
    ''' of zero or less, or above 81.1875, calls nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R59631(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R59632(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' This band has no explicit floor of zero, but the inner test for more than 71.375
        ' supplies one, so negative heights still fall through.
        If winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue > 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R59636(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R59643(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for the lowest height band. The bands do not overlap, so at most one of them
    ''' fires. Widths above 70.375 and up to 94.25, and widths above 104.1875, match no band here,
    ''' so this method sets no Base Price for them.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R59632(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                ' dPrice is rebuilt from zero in each band, so the value set is the constant
                ' alone, not added to any earlier total.
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' &H43E is 1086, the amount for widths in (0, 59.375]; for example, a width of 40
                ' sets Base Price to 1086.
                dPrice += &H43E
                ' pmodPrice copies dPrice so the history call can take the value and the mod price
                ' separately; in every band of this file the two are equal.
                pmodPrice = dPrice
                ' Every width table in this file writes to this same Base Price key.
                winPMC.SetPriceModValue("Base Price", dPrice)
                ' Logs the assignment with the operator "=" and id 59630; the id differs per band,
                ' so a history entry can be traced to the band that set it. The -1 arguments and
                ' the SubUnitTypes value cast from -1 are the same in every call in this file.
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59630, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' &H480 is 1152, the amount for widths above 59.375 and up to 70.375.
                dPrice += &H480
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59633, CSng(pmodPrice), False)
            End If
        End If
        ' The bounds jump from 70.375 to 94.25. &H842, which is 2114, covers (94.25, 104.1875].
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H842
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59634, CSng(pmodPrice), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for heights in (71.375, 79.1875]. Its six bands run without gaps from above 0 up
    ''' to 123.625, so any visible width in that span sets exactly one Base Price. For (0, 59.375],
    ''' (59.375, 70.375] and (94.25, 104.1875] its amounts equal those in R59632. It also covers
    ''' (70.375, 94.25] and (104.1875, 123.625].
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R59636(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H43E
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                ' Same amount as the matching band in R59632, but logged with id 59635, so the
                ' history still shows which height band was taken.
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59635, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H480
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59637, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' &H5EA is 1514, the amount for widths in (70.375, 83.375]; a width of 80 lands
                ' here.
                dPrice += &H5EA
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59638, CSng(pmodPrice), False)
            End If
        End If
        ' Like the bands above, this band and the two after it match only when IsVisible
        ' holds for D9_FrameWidthFree.
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' &H77C is 1916, the amount for (83.375, 94.25]. A width of exactly 94.25 takes
                ' this band, not the next one, because the next one needs strictly more than
                ' 94.25.
                dPrice += &H77C
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59639, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H842
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59640, CSng(pmodPrice), False)
            End If
        End If
        ' &H91C, which is 2332, is the top band. A width above 123.625 matches nothing in this
        ' method.
        If winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H91C
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59641, CSng(pmodPrice), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for heights in (79.1875, 81.1875], with the same six width bounds as R59636.
    ''' Only the two narrowest bands cost more here: &amp;H44A (1098) instead of 1086, and &amp;H48A
    ''' (1162) instead of 1152. The other four amounts are equal. Its history ids run downward from
    ''' 59648 to 59642 as widths rise.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R59643(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H44A
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                ' For example, a unit 50 wide at height 80 arrives through R59631's third band and
                ' is logged here at 1098 with id 59648.
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59648, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H48A
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59647, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' From this band up, the amounts are identical to R59636; only the history id
                ' differs.
                dPrice += &H5EA
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59646, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H77C
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59645, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H842
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59644, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' Widths above 123.625 fall past this last band and leave Base Price unset by this
                ' method.
                dPrice += &H91C
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 59642, CSng(pmodPrice), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Second entry path, keyed by answers rather than sizes. The jamb depth answer selects a
    ''' height dispatcher, and the glass answer adds a separate V-Groove Glass mod. The answers are
    ''' compared as whole strings that include the inch mark, so any other spelling or depth reaches
    ''' neither dispatcher and no Base Price is set here.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60014(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Call GeneratePriceMods_PB4_R60015(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Two depths share R60019, so they price identically.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Call GeneratePriceMods_PB4_R60019(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs whether or not a depth matched, so a unit can receive V-Groove Glass without a Base
        ' Price.
        If winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            Dim dPrice As Single
            Dim pmodPrice As Single
            ' Unlike the fixed amounts elsewhere, this price comes from a lookup keyed by the
            ' containing unit's width, not by DV9_FrameWidthValue.
            dPrice = winPMC.ContainingUnit.Width

            ' LookupPricingDim takes the table name, the string "0", the width as the dimension
            ' and the price book in m_iPriceBookID. Its result replaces the width in dPrice, so
            ' from here on dPrice holds the looked-up value.
            dPrice = Me.DataAccess.LookupPricingDim("Panel SL Ren S2 Glass VGroove", "0", dPrice, 0, Nothing, Me.m_iPriceBookID)
            pmodPrice = dPrice
            winPMC.SetPriceModValue("V-Groove Glass", dPrice)
            ' Logged under its own key with id 60244, separate from the Base Price entries.
            AddPricingHistory("V-Groove Glass", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60244, CSng(pmodPrice), False)
        End If
    End Sub

    ''' <summary>
    ''' Height dispatcher for the 5 3/8 depth. Heights in (0, 71.375] go to R60016 and heights in
    ''' (79.1875, 81.1875] go to R60027. A height between 71.375 and 79.1875, or above 81.1875,
    ''' calls neither.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60015(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R60016(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Here the upper bound is tested first and the lower bound inside it, the reverse of the
        ' first block; the result is the same half-open band (79.1875, 81.1875].
        If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R60027(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for the 5 3/8 depth at the lower heights. It has four bands ending at 50, with
    ''' amounts &amp;H257 (599), &amp;H281 (641), &amp;H34A (842) and &amp;H3B2 (946). A width above
    ''' 50 sets no Base Price.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60016(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H257
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60013, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                ' &H281, which is 641, applies to widths in (32.5625, 38.0625]; a width of 36 sets
                ' 641 with id 60017.
                dPrice += &H281
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60017, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H34A
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60020, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' 50 is inclusive, so a width of exactly 50 takes 946.
            If winProps.DV9_FrameWidthValue <= 50 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H3B2
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60021, CSng(pmodPrice), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same four width bands as R60016 for heights in (79.1875, 81.1875]. Only the two
    ''' narrowest bands cost more, &amp;H25C (604) and &amp;H287 (647), while (38.0625, 50] keeps
    ''' 842 and 946.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60027(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H25C
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                ' History ids in this method are 60026, 60023, 60024 and 60025, which is not band
                ' order.
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60026, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H287
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60023, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H34A
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60024, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H3B2
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60025, CSng(pmodPrice), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Height dispatcher shared by the 6 5/8 and 7 1/4 depths. Its first band, (0, 79.1875], is
    ''' wider than the 71.375 cut used for 5 3/8. So a height of 75 is priced here through R60028,
    ''' but the 5 3/8 path gives it no Base Price. Heights in (79.1875, 81.1875] go to R60033.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60019(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R60028(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                Call GeneratePriceMods_PB4_R60033(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for the deeper jambs up to height 79.1875. It uses the same four bands as
    ''' R60016, each priced a little higher: &amp;H262 (610), &amp;H28D (653), &amp;H355 (853) and
    ''' &amp;H3BE (958). A width of 36 at height 60 sets Base Price to 653 with id 60029.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R60028(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H262
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60022, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 32.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H28D
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60029, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 38.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H355
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60030, CSng(pmodPrice), False)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 44.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' Widths above 50 match no band and leave Base Price unset by this method.
            If winProps.DV9_FrameWidthValue <= 50 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dPrice As Single
                Dim pmodPrice As Single
                dPrice = 0

                dPrice += &H3BE
                pmodPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", CSng(dPrice), CSng(iUnit), -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 60031, CSng(pmodPrice), False)
            End If
        End If
    End Sub

End Class
