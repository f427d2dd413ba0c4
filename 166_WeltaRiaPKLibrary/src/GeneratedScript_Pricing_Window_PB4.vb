' Picks a window's "Base Price" from fixed price tables keyed on the jamb-depth answer, the frame
' height and the frame width, then writes it into the supplied price-mod container and records a
' pricing-history entry. There are two dispatch chains. R61241 fans out to tables that match only
' exact width and height pairs. R61210 first picks a height band and then a table that matches
' width bands. Both chains compare the jamb-depth answer as an exact string first, so an
' unrecognised answer sets no price. Each leaf method stores at most one value per call because
' its conditions never overlap, and none of them writes anything when no condition matches.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Routes by jamb-depth answer to one of two exact-size tables. The two tests cannot both pass,
    ''' so at most one child runs. An answer other than the three literals, including an empty one,
    ''' returns without touching winPMC.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61241(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The doubled quote inside the literal is one quote character, so the stored answer must
        ' end with the inch mark to match.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB4_R61242(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The two deeper answers share one table, so a price change for either of them in R61247
        ' applies to both.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" _
                    OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            GeneratePriceMods_PB4_R61247(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Exact-size table for the shallow jamb answer. A branch fires only when width and height
    ''' equal its listed values exactly. Only four sizes get a price here: 59.375 or 70.375 wide by
    ''' 79.1875 or 81.1875 high. For example, a 70.375 by 81.1875 frame reaches the fourth branch
    ''' and sets 1936, while a 70.4 wide frame sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61242(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' bRunningTotal is reset to zero in every branch before its single addend, so the stored
        ' value is just that branch's constant. bTemporary copies it, so the history call receives
        ' the same figure twice.
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' Width and height must both match, so a listed width paired with any other height falls
        ' through all four branches.
        If (winProps.DV9_FrameWidthValue = 59.375 AndAlso winProps.DV8_FrameHeightValue = 79.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1721
            bTemporary = bRunningTotal
            ' The price is stored under the "Base Price" key before the history entry is added.
            ' The history call passes the same amount, the unit index, the "=" operator and a
            ' constant specific to this branch.
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61040, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue = 70.375 AndAlso winProps.DV8_FrameHeightValue = 79.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1920
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61042, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue = 59.375 AndAlso winProps.DV8_FrameHeightValue = 81.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1737
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61249, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue = 70.375 AndAlso winProps.DV8_FrameHeightValue = 81.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1936
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61250, bTemporary, False)
        End If
    End Sub
    ''' <summary>
    ''' Same four exact sizes as R61242, reached for the two deeper jamb answers. Each size costs 24
    ''' more here: 59.375 by 79.1875 gives 1745 instead of 1721, and 70.375 by 81.1875 gives 1960
    ''' instead of 1936.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61247(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' Matching is by exact equality on the dimensions, so a width or height differing from the
        ' listed values in any digit skips every branch and leaves winPMC unchanged.
        If (winProps.DV9_FrameWidthValue = 59.375 AndAlso winProps.DV8_FrameHeightValue = 79.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1745
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61246, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue = 70.375 AndAlso winProps.DV8_FrameHeightValue = 79.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1944
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61248, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue = 59.375 AndAlso winProps.DV8_FrameHeightValue = 81.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1761
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61125, bTemporary, False)
        End If
        ' This branch covers the largest listed size, and its history constant differs from the
        ' one in the matching branch of R61242.
        If (winProps.DV9_FrameWidthValue = 70.375 AndAlso winProps.DV8_FrameHeightValue = 81.1875) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1960
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61126, bTemporary, False)
        End If
    End Sub
    ''' <summary>
    ''' Entry to the banded chain. It uses the same jamb-depth split as R61241, sending the shallow
    ''' answer to R61211 and the two deeper answers to R61226.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61210(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB4_R61211(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" _
                    OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            GeneratePriceMods_PB4_R61226(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Chooses a height band for the shallow jamb. The bands are (0, 79.1875] and (79.1875,
    ''' 81.1875], and both also require IsVisible on D8_FrameHeightFree to return true. A height of
    ''' zero or less, a height above 81.1875, or a failed visibility check calls neither table.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61211(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The lower bound is strict and the upper bound inclusive, so a height of exactly 79.1875
        ' goes to R61212 and never also to R61219.
        If (winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then GeneratePriceMods_PB4_R61212(wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then GeneratePriceMods_PB4_R61219(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub
    ''' <summary>
    ''' Width-band table for the lower height band at the shallow jamb. Six half-open bands cover
    ''' (0, 121.9375]. A width on a boundary belongs to the lower band, so 59.375 costs 1172 and
    ''' 59.4 costs 1261. Widths above 121.9375 or not positive set no price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61212(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' The bands are disjoint, so checking them in ascending order does not change the result.
        ' A new band must meet its neighbours' bounds exactly, or some widths get no price or get
        ' written twice.
        If (winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1172
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61209, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 59.375 AndAlso winProps.DV9_FrameWidthValue <= 70.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1261
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61027, bTemporary, False)
        End If
        ' From this band upward the prices equal those in R61219, so the two height bands differ
        ' only for widths up to 70.375.
        If (winProps.DV9_FrameWidthValue > 70.375 AndAlso winProps.DV9_FrameWidthValue <= 83.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1675
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61229, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.375 AndAlso winProps.DV9_FrameWidthValue <= 94.25) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1894
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61230, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.25 AndAlso winProps.DV9_FrameWidthValue <= 102.4375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2244
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61231, bTemporary, False)
        End If
        ' This is the widest band. Nothing beyond 121.9375 is priced by this method.
        If (winProps.DV9_FrameWidthValue > 102.4375 AndAlso winProps.DV9_FrameWidthValue <= 121.9375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2511
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61017, bTemporary, False)
        End If
    End Sub
    ''' <summary>
    ''' Width-band table for the upper height band (above 79.1875 up to 81.1875) at the shallow
    ''' jamb. For example, with height 80, width 65 and answer "5 3/8" plus the inch mark, the path
    ''' is R61210, then R61211, then this method. The width falls in (59.375, 70.375], so 1271 is
    ''' stored.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61219(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' This band costs 12 more than the same band in R61212 (1184 against 1172), and the next
        ' band costs 10 more (1271 against 1261).
        If (winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1184
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61218, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 59.375 AndAlso winProps.DV9_FrameWidthValue <= 70.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1271
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61220, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 70.375 AndAlso winProps.DV9_FrameWidthValue <= 83.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1675
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61221, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.375 AndAlso winProps.DV9_FrameWidthValue <= 94.25) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1894
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            ' The history constant here does not follow the neighbouring branches' sequence, so
            ' each branch's constant has to be checked on its own when editing.
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61030, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.25 AndAlso winProps.DV9_FrameWidthValue <= 102.4375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2244
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61016, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 102.4375 AndAlso winProps.DV9_FrameWidthValue <= 121.9375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2511
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61224, bTemporary, False)
        End If
    End Sub
    ''' <summary>
    ''' Same height split as R61211, applied to the two deeper jamb answers. It sends the lower band
    ''' to R61227 and the upper band to R61234, with the same visibility requirement and the same
    ''' gaps below zero and above 81.1875.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61226(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The bounds are identical to those in R61211, so a change to one height band has to be
        ' made in both methods to keep the two jamb chains aligned.
        If (winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then GeneratePriceMods_PB4_R61227(wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then GeneratePriceMods_PB4_R61234(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub
    ''' <summary>
    ''' Width-band table for the lower height band at the deeper jamb answers. It uses the same six
    ''' bands as R61212 with higher prices: 25 more for the first, third and fourth bands, 23 more
    ''' for the second, and 27 more for the two widest.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61227(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' A width of exactly 59.375 stays in this band and costs 1197. Anything just above it
        ' costs 1284.
        If (winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1197
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61225, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 59.375 AndAlso winProps.DV9_FrameWidthValue <= 70.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1284
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61235, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 70.375 AndAlso winProps.DV9_FrameWidthValue <= 83.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1700
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61236, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.375 AndAlso winProps.DV9_FrameWidthValue <= 94.25) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1919
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61237, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.25 AndAlso winProps.DV9_FrameWidthValue <= 102.4375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2271
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61238, bTemporary, False)
        End If
        ' The widest band costs 2538, the same as in R61234, so the deeper jamb answers differ by
        ' height band only for narrower widths.
        If (winProps.DV9_FrameWidthValue > 102.4375 AndAlso winProps.DV9_FrameWidthValue <= 121.9375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2538
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61239, bTemporary, False)
        End If
    End Sub
    ''' <summary>
    ''' Width-band table for the upper height band at the deeper jamb answers. The first two bands
    ''' cost 12 more than in R61227 (1209 and 1296). From 70.375 upward the prices equal those in
    ''' R61227.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61234(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bTemporary As Single
        Dim bRunningTotal As Single

        ' As in every banded table, a width of zero or less matches no branch and leaves any
        ' existing "Base Price" entry in winPMC as it was.
        If (winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1209
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61233, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 59.375 AndAlso winProps.DV9_FrameWidthValue <= 70.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1296
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61228, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 70.375 AndAlso winProps.DV9_FrameWidthValue <= 83.375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1700
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61014, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.375 AndAlso winProps.DV9_FrameWidthValue <= 94.25) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 1919
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61222, bTemporary, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.25 AndAlso winProps.DV9_FrameWidthValue <= 102.4375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2271
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61223, bTemporary, False)
        End If
        ' This is the last band of the upper table. For example, a 110 wide frame at height 81
        ' with a "7 1/4" answer reaches this branch and stores 2538.
        If (winProps.DV9_FrameWidthValue > 102.4375 AndAlso winProps.DV9_FrameWidthValue <= 121.9375) Then
            '  Base Price
            bRunningTotal = 0
            bRunningTotal += 2538
            bTemporary = bRunningTotal
            winPMC.SetPriceModValue("Base Price", bRunningTotal)
            AddPricingHistory("Base Price", bRunningTotal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61232, bTemporary, False)
        End If
    End Sub
End Class
